' Holds the business logic of a customer credit note, built either blank by Init or from an
' existing invoice by InitForInvoice, which copies the header and every non-grouper line with a
' zero quantity for the user to fill in. Calc rebuilds totals, header discount, rounding, due and
' on-account amounts from the lines, and the PropertyChanged handler reruns it after each change.
' isValid runs Calc and then the business checks. Process wraps _Process in a transaction, which
' writes stock ledger rows, grouped GL rows, debtor entries and a till transaction, and writes
' credited quantities back to the source invoice; Process then updates stock levels line by line
' in separate retried transactions. Init or LoadFromTransportableDictionary must set _ddx first,
' because Calc, addLine and the handlers read it.
Imports AppCore.Utils
Imports melredor.Common
Imports melredor.GL
Imports melredor.Stock

Namespace Invoice
''' <summary>
''' Adds credit-note behaviour on top of the fields inherited from the base class, and implements
''' the transport interfaces that export the note to a dictionary with its lines and load it back
''' from one.
''' </summary>
Public Class Inv_Creditnote
    Inherits DD.Invoice.Inv_Creditnote
    Implements ITransportable, ITransportableDictionary

    ''' <summary>
    ''' Set by Init from the "invoice.line.allow_below_cost" setting, with True passed as the
    ''' default; this class itself never reads it.
    ''' </summary>
    Public __AllowBelowCost As Boolean = False

    ''' <summary>
    ''' Detail lines are linked to this master through "creditnoteno"; WithEvents lets
    ''' Details_ListChanged forward each line change as a "detail_" property change on the header.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of Inv_Creditnote, Inv_Creditnote_Detail)("creditnoteno", Me)

    ''' <summary>
    ''' Gives a new note its defaults from the context: today's date, type "C", till, user, branch,
    ''' warehouse and currency. It must run before any method that uses _ddx.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx
        Details.NewMaster()
        setTaxsystem(ddx.DefaultTaxSystem)

        creditnotedate = Date.Now.Date
        ' "C" notes always get cash rounding in Calc and get no customer ledger entries in
        ' _Process; the "A" type is the one that creates debtor entries and on-account amounts.
        creditnotetype = "C"

        tillno = Inv_Tillno.GetTillNoForActiveUserOrMachine(ddx)
        empno = ddx.ActiveUserNo

        branchno = ddx.DefaultBranchNo

        transactiondate = Date.Today

        receiving_warehouseno = ddx.DefaultWarehouseno

        ' coalesceNonZero picks the invoice currency setting and falls back to the application
        ' default when the first value is zero.
        currencyno = coalesceNonZero(ddx.Config.getConfigInt("invoice.currency.default"), ddx.Config.getConfigInt("app.currency.default"))

        __AllowBelowCost = ddx.Config.getConfigBool("invoice.line.allow_below_cost", True)

        ' Later read by C_Security_Log.SetDocRefNoFromUniqueID in _Process to attach the credit
        ' note number once the note has one.
        Me.unique_id = UUID()
    End Sub

    ''' <summary>
    ''' Builds a credit note that mirrors an invoice. Header values come from the invoice, and each
    ''' line is copied with quantity 0 and invoice_qty holding the invoiced quantity, so nothing is
    ''' credited until quantities are entered. Lines left at zero are dropped when the note is
    ''' posted.
    ''' </summary>
    Sub InitForInvoice(ByVal ddx As MelreDorContext, ByVal invoiceno As Integer)
        Init(ddx)
        Me.invoiceno = invoiceno
        loadInvoice()
        ' The reference for invoice 1234 is "INV-1234"; _Process copies it onto every GL and
        ' debtor row.
        Me.reference = String.Format("INV-{0}", invoiceno)

        ' If the invoice has no tax system, the default set by Init stays in place.
        If Not (Me.Invoice.taxsystemno Is Nothing) Then
            taxsystemno = Me.Invoice.taxsystemno
            loadTaxsystem()
        End If

        ' Assigning custno fires the custno branch of the PropertyChanged handler, which loads the
        ' customer's discount, tax system, branch, warehouse, rep and currency and clears the
        ' addresses. The assignments that follow therefore have to come after it so the invoice's
        ' values win.
        Me.custno = Me.Invoice.custno

        ' The currency is copied only when the invoice has both a currency and a positive rate.
        ' The rate is set after currencyno because the currencyno handler recalculates a current
        ' rate, and assigning afterwards keeps the rate the invoice was raised at.
        If Not (Me.Invoice.currencyno Is Nothing) And Me.Invoice.currency_roe_default > 0 Then
            Me.currencyno = Me.Invoice.currencyno
            Me.currency_roe_default = Me.Invoice.currency_roe_default
        End If

        ' Without a rep on the invoice, empno keeps the value set earlier.
        If Not (Me.Invoice.repno Is Nothing) Then
            empno = Me.Invoice.repno
        End If
        Me.projectno = Me.Invoice.projectno
        Me.branchno = Me.Invoice.branchno
        Me.amount_onaccount = Me.Invoice.amount_onaccount
        ' The note takes the invoice's type, so an on-account invoice yields an on-account ("A")
        ' credit note.
        Me.creditnotetype = Me.Invoice.invoicetype
        Me.customer_address = Me.Invoice.customer_address
        Me.customer_billing_addressno = Me.Invoice.customer_billing_addressno
        Me.customer_name = Me.Invoice.customer_name
        Me.customer_vatno = Me.Invoice.customer_vatno
        Me.discount_percent = Me.Invoice.discount_percent

        ' The Then branch is empty on purpose: with "creditnote.use_emp_warehouse" true (True is
        ' passed as the default), the warehouse set by Init is kept. Only when the setting is
        ' false does stock go back to the warehouse the invoice sent from.
        If ddx.Config.getConfigBool("creditnote.use_emp_warehouse", True) Then
        Else
            If Not (Me.Invoice.sending_warehouseno Is Nothing) Then
                Me.receiving_warehouseno = Me.Invoice.sending_warehouseno
            End If
        End If

        Me.Invoice.Details.Load()
        For Each IDET As Inv_Invoice_Detail In Me.Invoice.Details
            ' Grouper lines are skipped and get no credit line.
            If IDET.is_grouper Then Continue For

            Dim ICDET As New Inv_Creditnote_Detail
            ICDET.Init(ddx)
            ICDET.is_return = IDET.is_return
            ICDET.stock_unitno = IDET.stock_unitno
            ICDET.description = IDET.description
            ' When the invoice line has no lookup code, the stock code is used in its place.
            If String.IsNullOrEmpty(IDET.lookupcode) Then
                ICDET.lookupcode = IDET.StCode
            Else
                ICDET.lookupcode = IDET.lookupcode
            End If

            ICDET.note = IDET.note
            ICDET.orderer = IDET.orderer
            ' Zero means nothing is credited yet; invoice_qty records how much was invoiced for
            ' the user to choose from.
            ICDET.quantity = 0
            ICDET.invoice_qty = IDET.quantity
            ' Serial numbers are copied one by one into new serial rows, keeping only the serialno
            ' value.
            ICDET.Serials.Clear()

            For Each ISERIAL As Inv_Invoice_Detail_Serial In IDET.Serials
                Dim ICDETSERIAL As New Inv_Creditnote_Detail_Serial
                ICDETSERIAL.serialno = ISERIAL.serialno
                ICDET.Serials.Add(ICDETSERIAL)
            Next

            ICDET.stockno = IDET.stockno
            ICDET.stock_unitno = IDET.stock_unitno
            ' The invoice date is passed along with the VAT type, so the translation is made
            ' relative to the date the invoice was raised.
            ICDET.vattypeno = Taxsystem.VATChangeTranslate(IDET.vattypeno, Me.Invoice.invoicedate)

            ICDET.loadStock()
            ICDET.loadStock_Unit()

            ' Non-stock items keep the invoice's cost for both cost fields. Stocked items are
            ' costed at current stock cost, and their last purchase cost comes from the "LPUR"
            ' valuation method.
            If ICDET.Stock.nsiitem Then
                ICDET.costprice = IDET.costprice
                ICDET.last_purchase_cost = IDET.costprice
            Else
                ICDET.costprice = ICDET.Stock.CostForValue(ICDET.Stock_Unit)
                ICDET.last_purchase_cost = ICDET.Stock.CostForValueByValuationMethod(ICDET.Stock_Unit, valmethod:="LPUR")
            End If

            ICDET.unitprice_exc = IDET.unitprice_exc
            ICDET.discount_perc = IDET.discount_perc
            ICDET.receiving_warehouseno = receiving_warehouseno

            ' This is the same warehouse rule as the header, applied per line so each line can
            ' return to the warehouse its own invoice line sent from.
            If ddx.Config.getConfigBool("creditnote.use_emp_warehouse", True) Then
            Else
                If Not (IDET.sending_warehouseno Is Nothing) Then
                    ICDET.receiving_warehouseno = IDET.sending_warehouseno
                End If
            End If

            ' Lot rows are created with the lot number and reference only; lot quantities are left
            ' for the user to set.
            For Each IDETLOT In IDET.Lots
                Dim ICDETLOT = ICDET.Lots.AddNew
                ICDETLOT.Init(ddx)
                ICDETLOT.setCreditnotedetail(ICDET)
                ICDETLOT.lotno = IDETLOT.lotno
                ICDETLOT.lot_reference = IDETLOT.lot_reference
            Next

            ICDET.giftvoucherno = IDET.giftvoucherno

            ' The line is linked to this note before Calc and isValid run on it.
            ICDET.setCreditnote(Me)
            ICDET.Calc()
            ICDET.isValid()

            Details.Add(ICDET)
        Next

        ' The invoice totals are copied as they stand. Because every copied line has quantity 0,
        ' the next Calc replaces them with totals worked out from the lines.
        Me.due = Me.Invoice.due
        Me.totalex = Me.Invoice.totalex
        Me.totalinc = Me.Invoice.totalinc
    End Sub

    ''' <summary>
    ''' Rebuilds the header figures from the lines. It adds up the unrounded line totals and VAT,
    ''' then applies the header discount and its VAT, cash rounding, due_vat, the on-account amount
    ''' and the discount totals, and finally spreads the header discount back onto the lines.
    ''' </summary>
    Sub Calc()
        ' A posted note (one with auditno set) is frozen, and without a tax system no figures can
        ' be worked out.
        If Me.auditno IsNot Nothing Then Exit Sub
        If taxsystemno Is Nothing Then Return

        Dim totalex As Decimal = 0
        Dim totaltax As Decimal = 0

        Dim totalinc As Decimal = 0
        Dim due_vat As Decimal = 0
        Dim due_exc As Decimal = 0
        Dim tot_line_sum_discount As Decimal = 0

        ' VAT is added for lines with a positive inclusive total and subtracted otherwise, so
        ' lines of both signs can be mixed on one note.
        For Each row As Inv_Creditnote_Detail In Me.Details
            totalex += row.linetotal_exc_notrounded
            If row.linetotal_inc > 0 Then
                totaltax += row.vatamount
            Else : totaltax -= row.vatamount
            End If
            tot_line_sum_discount += row.line_discount_amt
        Next
        ' The inclusive total is rounded from the unrounded sum of exclusive total plus tax, not
        ' from the two separately rounded parts.
        totalinc = AppCore.Utils.SmartRoundPreferRoundNumber(totalex + totaltax)
        totalex = AppCore.Utils.SmartRound(totalex)
        totaltax = AppCore.Utils.SmartRound(totaltax)
        Me.totalex = totalex
        Me.taxtotal = totaltax
        Me.totalinc = totalinc
        Me.loadTaxsystem()
        ' The header discount's VAT always uses the tax system's NormalOutput rate, whatever VAT
        ' types the lines carry.
        Dim ostax = taxsystem.NormalOutput
        Dim vat_on_discount As Decimal = 0
        If (totaltax <> 0) Then
            'calc vat on discount
            vat_on_discount = discount_amount * ostax.rate
            vat_on_discount = AppCore.Utils.SmartRound(vat_on_discount)
            due_vat = totaltax - vat_on_discount
        End If

        due_exc = totalinc - discount_amount - vat_on_discount
        Dim applyRounding As Boolean = False
        ' Cash notes are always rounded. Other types are rounded when "invoice.rounding.onaccount"
        ' is on or when part of the note is paid out in cash.
        If creditnotetype = "C" Then
            applyRounding = True
        Else
            applyRounding = _ddx.Config.getConfigBool("invoice.rounding.onaccount", True)
            If amount_cash <> 0 Then
                applyRounding = True
            End If
        End If

        If applyRounding Then
            ' A note that is not tied to an invoice rounds up, and one raised from an invoice
            ' rounds down, using the setting-driven helpers.
            If invoiceno Is Nothing Then
                due = RoundUpToSetting(_ddx, due_exc)
            Else
                due = RoundDownToSetting(_ddx, due_exc)
            End If
        Else
            due = due_exc
        End If

        ' rounding holds the signed difference the rounding added, and _Process's balancing entry
        ' absorbs it in the GL.
        Me.rounding = due - due_exc

        ' On-account is left out of alreadypaid, because for "A" notes it is the amount being
        ' worked out from this total.
        Dim alreadypaid As Decimal = amount_cash + amount_cheque + amount_creditcard + amount_debitcard + amount_directbank + amount_other

        If totaltax <> 0 Then
            ' The VAT share of the rounding is always taken off due_vat, whichever way the
            ' rounding went.
            due_vat = due_vat - Math.Abs(Me.rounding * ostax.rate)
            due_vat = AppCore.Utils.SmartRound(due_vat)
        End If
        Me.due_vat = due_vat

        ' For "A" notes, whatever is not paid out through the tenders goes on account. For
        ' example, a due of 100 with 30 paid in cash leaves 70 on account; the absolute value is
        ' stored.
        If Me.creditnotetype = "A" Then
            Dim amt As Decimal
            If due > 0 Then
                amt = due - alreadypaid
            Else : amt = due - alreadypaid * -1
            End If
            Me.amount_onaccount = Math.Abs(amt)
        End If

        ' For example, a totalex of 200 at 5 percent gives a discount_amount of 10.
        Me.discount_amount = AppCore.Utils.SmartRound(Me.totalex * discount_percent / 100)
        Me.total_discount_line = AppCore.Utils.SmartRound(tot_line_sum_discount)
        Me.total_discount_amt = Me.discount_amount + Me.total_discount_line
        If Me.totalex <> 0 Then
            ' The overall percentage is measured against the total before line discounts. For
            ' example, a totalex of 190 with 10 in line discounts and a header discount of 9.5
            ' gives 19.5 / 200 * 100 = 9.75.
            Dim totalexwithlinedisc = Me.totalex + Me.total_discount_line
            Me.total_discount_perc = Math.Round(Me.total_discount_amt / totalexwithlinedisc * 100, 2)
        End If

        Me._DistributeDiscountOnTotal()
    End Sub

    ''' <summary>
    ''' Spreads the header discount over the lines in proportion to their exclusive totals, without
    ''' rounding. For example, a discount of 10 on a totalex of 200 gives a line of 50 a share of
    ''' 2.5, leaving linetotal_exc_min_totaldisc at 47.5.
    ''' </summary>
    Sub _DistributeDiscountOnTotal()
        Dim tot_discount_amt = Me.discount_amount
        For Each idet As Inv_Creditnote_Detail In Me.Details
            ' Zero guards stop a division by zero and give zero-value lines no share.
            If totalex = 0 Or idet.linetotal_exc = 0 Then
                idet.discount_on_total = 0
            Else
                idet.discount_on_total = tot_discount_amt / totalex * idet.linetotal_exc
            End If
            idet.linetotal_exc_min_totaldisc = idet.linetotal_exc - idet.discount_on_total
        Next
    End Sub

    ''' <summary>
    ''' Raises a header property change named "detail_" plus the line property, so a line edit sets
    ''' off the header's PropertyChanged handler and, through it, Calc.
    ''' </summary>
    Protected Friend Sub DetailChanged(ByVal detailprop As String)
        Me.PropertyHasChanged("detail_" & detailprop)
    End Sub

    ''' <summary>
    ''' Adds up all payment types including on-account and takes the absolute value, so that isValid
    ''' can compare it with the size of due whether due is positive or negative.
    ''' </summary>
    Private ReadOnly Property AmountTendered As Decimal
        Get
            Dim totalTendered As Decimal
            totalTendered = amount_cash + amount_cheque + amount_debitcard + amount_creditcard + amount_other + amount_directbank + amount_onaccount
            totalTendered = Math.Abs(totalTendered)
            Return totalTendered
        End Get
    End Property

    ''' <summary>
    ''' Adds a stock line to a note that has no source invoice; invoice-based notes are limited to
    ''' the lines copied from the invoice. unitno is ByRef, so when it is Nothing or 0 the caller's
    ''' variable is also changed to the item's main unit.
    ''' </summary>
    Function addLine(ByRef stockno As Integer, ByRef unitno As Integer?, Optional ByVal qty As Decimal = 1) As Inv_Creditnote_Detail
        If Not (Me.invoiceno Is Nothing) Then
            Throw New InvalidBizException("Can't Add Items - Credit Note From Invoice")
        End If

        Dim idet As New Inv_Creditnote_Detail
        idet.Init(_ddx)
        idet.stockno = stockno
        idet.loadStock()
        idet.quantity = qty
        If unitno Is Nothing OrElse unitno = 0 Then
            unitno = idet.Stock.main_unitno
        End If
        ' The line is linked to the note before the unit is loaded and Reset is called.
        idet.setCreditnote(Me)
        idet.stock_unitno = unitno
        idet.loadStock_Unit()
        idet.Reset()

        Details.Add(idet)
        Return idet
    End Function

    ''' <summary>
    ''' Runs Calc and then checks the note in order. The first failure sets _error and returns
    ''' False, and only the tax system and warehouse checks also mark a column error. Process relies
    ''' on this through _Process before anything is written.
    ''' </summary>
    Function isValid() As Boolean

        Me.Calc()
        If Me.taxsystemno Is Nothing Then Me._error = "Tax System Empty" : Me.SetColumnError("taxsystemno", "Tax System Empty") : Return False
        If Me.receiving_warehouseno Is Nothing Then Me._error = "Receiving Warehouse Required" : Me.SetColumnError("receiving_warehouseno", "Receiving Warehouse Required") : Return False

        For Each idet As Inv_Creditnote_Detail In Me.Details
            If Not idet.isValid Then
                ' The line number is 1-based, giving messages such as "Line#3[ABC] - reason".
                _error = String.Format("Line#{0}[{1}] - {2}", Me.Details.IndexOf(idet) + 1, idet.StCode, idet.Error)
                Return False
            End If
        Next

        ' Tender amounts are always entered as positive figures; the direction of the money comes
        ' from the sign of due.
        If amount_cash < 0 Then _error = "cash amount can't be below zero" : Return False
        If amount_cheque < 0 Then _error = "cheque amount can't be below zero" : Return False
        If amount_debitcard < 0 Then _error = "debitcard  amount can't be below zero" : Return False
        If amount_creditcard < 0 Then _error = "creditcard amount can't be below zero" : Return False
        If amount_other < 0 Then _error = "other amount can't be below zero" : Return False
        If amount_directbank < 0 Then _error = "directbank amount can't be below zero" : Return False

        'check amount_onaccount
        If creditnotetype = "A" Then
            If Me.custno Is Nothing Then _error = "Customer not Selected" : Return False
            Me.loadCust()
            If Cust.cashclient Then
                If amount_onaccount > 0 Then
                    _error = "Customer is cash only client"
                    Return False
                End If
            End If

            If due > 0 Then
                If amount_onaccount > due Then
                    _error = "Customer can not have more on account than invoice total"
                    Return False
                End If
            End If
        End If

        ' For example, a due of -50 is met by 20 in cash and 30 on account, because 50 equals the
        ' absolute value of -50.
        Dim amt = AmountTendered
        If amt <> Math.Abs(due) Then
            _error = "Amount does not equal due"
            Return False
        End If


        Me.Details.Load()
        ' Zero-quantity lines do not count, so a note copied from an invoice fails here until at
        ' least one quantity is entered.
        If Me.FilteredDetail.Count = 0 Then
            _error = "No Items on Credit Note"
            Return False
        End If
        ' The variable named checkdateafter holds the lower bound and checkdateBefore the upper
        ' one. A date that falls exactly on either bound passes.
        Dim checkdateafter As Date = _ddx.Config.GL_NotPost_Before
        Dim checkdateBefore As Date = _ddx.Config.GL_NotPost_After

        If Me.creditnotedate > checkdateBefore Then
            _error = "Date after 'Not Post After' setting: " & checkdateBefore.ToShortDateString
            Return False
        End If

        If Me.creditnotedate < checkdateafter Then
            _error = "Date before 'Not Post Before' setting: " & checkdateafter.ToShortDateString
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The lines with a non-zero quantity, which are the only ones posted by _Process.
    ''' </summary>
    Private ReadOnly Property FilteredDetail As List(Of Inv_Creditnote_Detail)
        Get
            Dim retlist As New List(Of Inv_Creditnote_Detail)

            For Each itm In Me.Details
                If itm.quantity = 0 Then Continue For
                retlist.Add(itm)
            Next

            Return retlist
        End Get
    End Property

    ''' <summary>
    ''' The GL grouping key of account number plus VAT type. Key renders account 4000 with VAT type
    ''' 2 as "4000|2".
    ''' </summary>
    Private Class Grouper

        Public Sub New(ByVal accno As Integer, ByVal vno As Integer)
            AccountNo = accno
            VatNo = vno
        End Sub

        Public Property AccountNo As Integer
        Public Property VatNo As Integer

        Public ReadOnly Property Key As String
            Get
                Return String.Format("{0}|{1}", Me.AccountNo, VatNo)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Collects sales and cost per account and VAT pair. Grouper does not override equality here,
    ''' so two instances with equal numbers would be separate dictionary keys; addEntry therefore
    ''' searches for an existing key with the same Key string and reuses that instance.
    ''' </summary>
    Private Class GrouperDict
        Inherits Dictionary(Of Grouper, _SalesAndCost)

        Public Sub addEntry(ByVal acc As Integer, ByVal vatno As Integer, ByVal totalex As Decimal, ByVal cost As Decimal, ByVal vatamt As Decimal)
            Dim newgroup As New Grouper(acc, vatno)
            Dim foundgroup As Grouper = Nothing
            For Each item As Grouper In Me.Keys
                If (item.Key = newgroup.Key) Then
                    foundgroup = item
                End If
            Next
            If (foundgroup Is Nothing) Then foundgroup = newgroup
            If (ContainsKey(foundgroup) = False) Then Me(foundgroup) = New _SalesAndCost
            Me(foundgroup).costprice += cost
            Me(foundgroup).linetotal_exc += totalex
            ' VAT is stored with the opposite sign to a positive line total, so a sale of 100 with
            ' 15 VAT leaves vatamount at -15; _Process relies on this when it rolls VAT into
            ' AccountDict.
            If (totalex > 0) Then
                Me(foundgroup).vatamount -= vatamt
            Else : Me(foundgroup).vatamount += vatamt
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Totals per integer key; _Process passes the VAT type number as that key, and uses the
    ''' resulting VAT totals to post to each VAT type's control account.
    ''' </summary>
    Private Class AccountDict
        Inherits Dictionary(Of Integer, _SalesAndCost)

        Public Sub addEntry(ByVal acc As Integer, ByVal totalex As Decimal, ByVal cost As Decimal, ByVal vatamt As Decimal)

            If (ContainsKey(acc) = False) Then Me(acc) = New _SalesAndCost
            Me(acc).linetotal_exc += totalex
            ' VAT and cost follow the sign of the line total, so a positive total subtracts VAT
            ' and adds cost while a negative one does the reverse.
            If (totalex > 0) Then
                Me(acc).vatamount -= vatamt
                Me(acc).costprice += cost
            Else : Me(acc).vatamount += vatamt
                Me(acc).costprice -= cost
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Holds one cost balance per GL account, and is used for both the stock accounts and the
    ''' cost-of-sales accounts.
    ''' </summary>
    Private Class GrouperStock
        Inherits Dictionary(Of Integer, GrouperStockInfo)

        Public Class GrouperStockInfo
            Public CostPrice As Decimal
        End Class

        Public Sub addEntry(ByVal acc As Integer, ByVal cost As Decimal, ByVal stock_increase As Boolean)
            If (ContainsKey(acc) = False) Then Me(acc) = New GrouperStockInfo
            Dim stk = Me(acc)
            ' The sign of the cost is dropped and direction comes only from stock_increase. For
            ' example, a cost of -30 with stock_increase False subtracts 30.
            cost = Math.Abs(cost)
            If stock_increase Then
                stk.CostPrice += cost
            Else
                stk.CostPrice -= cost
            End If
        End Sub
    End Class


    ''' <summary>
    ''' Posts the note inside the transaction that Process has opened. It validates, removes empty
    ''' lines, saves the header, writes stock ledger rows and accumulates the GL amounts per line,
    ''' and posts grouped GL rows, VAT, loyalty, debtor, cash and bank entries. It then posts any
    ''' leftover difference as an adjustment, records the till transaction, stamps the audit number,
    ''' and writes credited quantities back to the invoice.
    ''' </summary>
    Private Sub _Process(ByVal ddx As MelreDorContext)
        If Not isValid() Then Throw New InvalidBizException(_error)

        ' Any audit number above zero means the note was already posted.
        If Me.auditno > 0 Then Throw New InvalidBizException("Can't post twice!")

        ' Zero-quantity lines are gathered first and deleted afterwards, because deleting from
        ' Details while looping over it would change the list being walked.
        Dim todel As New List(Of Inv_Creditnote_Detail)
        For Each idet As Inv_Creditnote_Detail In Me.Details
            If idet.quantity = 0 Then todel.Add(idet)
        Next

        For Each idet As Inv_Creditnote_Detail In todel
            Me.Details.DeleteItem(ddx, idet)
        Next

        Me.loadTaxsystem()
        Dim ostax = taxsystem.NormalOutput
        ' Calc runs again after the deletions so the totals posted below match the lines that
        ' remain.
        Me.Calc()

        ddx.BeginSave()
        _ddx = ddx
        If Me.transactiondate Is Nothing Then
            Me.transactiondate = Me.creditnotedate
        End If
        Me.edit_userno = ddx.ActiveUserNo
        Me.edit_date = Date.Now
        ' The header is saved before the audit number is requested, because the audit description
        ' and every docrefno below use creditnoteno.
        ddx.Save(Me)

        Dim auditno As Integer = ddx.getAuditNo(String.Format("CRN {0}", creditnoteno))
        Dim module_ As String = "CRN"

        ' salesgrouper collects sales per account and VAT type, grouperstockwarehouse collects
        ' stock value per stock account, grouperstockcos collects cost per cost-of-sales account,
        ' and grouperStockOnInvoice collects trade-in stock lines per stock account and VAT type.
        ' accountgrouper then collects VAT per VAT type for the control accounts.
        Dim salesgrouper As New GrouperDict
        Dim grouperstockcos As New GrouperStock
        Dim grouperstockwarehouse As New GrouperStock
        Dim grouperStockOnInvoice As New GrouperDict

        Dim accountgrouper As New AccountDict

        Dim gl As Gldetail

        ' Every amount written to the ledgers is multiplied by this rate, which the currencyno
        ' handler sets to 1 for the application default currency.
        Dim exchrate As Decimal = Me.currency_roe_default


        For Each idet As Inv_Creditnote_Detail In Me.FilteredDetail
            idet.loadStock_Unit()
            idet.loadStock()
            idet.preProcess()

            ' VB's And binds tighter than Or, so the test reads (trade-in And quantity > 0) Or
            ' return. Despite its name, the resulting flag is passed to GrouperStock as
            ' stock_increase: False means stock leaves, True means stock comes back.
            Dim round_cost_price As Boolean
            If idet.Stock.is_trade_in And idet.quantity > 0 Or idet.is_return Then
                round_cost_price = False
            Else
                round_cost_price = True
            End If


            ' Lot-tracked items get one stock ledger row per lot with the lot's quantity; other
            ' items get a single row for the line.
            If idet.Stock.is_lot_tracking Then
                For Each lot In idet.Lots
                    Dim lotstdetail As Stdetail
                    lotstdetail = New Stdetail
                    lotstdetail.auditno = auditno
                    lotstdetail.stdate = creditnotedate
                    lotstdetail.stockno = idet.stockno
                    lotstdetail.docrefno = creditnoteno
                    lotstdetail.module_ = module_
                    lotstdetail.description = idet.description
                    lotstdetail.unitno = idet.stock_unitno
                    lotstdetail.costprice = idet.costprice
                    ' Outgoing movements (trade-in with positive quantity, or returns) get a
                    ' negative quantity and a credit, while incoming ones get a positive quantity
                    ' and a debit.
                    If idet.Stock.is_trade_in And idet.quantity > 0 Or idet.is_return Then
                        lotstdetail.qty = Math.Abs(lot.quantity) * -1
                        lotstdetail.debit = 0
                        lotstdetail.credit = Math.Abs(idet.linetotal_exc * exchrate)
                    Else
                        lotstdetail.qty = Math.Abs(lot.quantity)
                        lotstdetail.debit = Math.Abs(idet.linetotal_exc * exchrate)
                        lotstdetail.credit = 0
                    End If
                    lotstdetail.repno = empno
                    lotstdetail.vatno = idet.vattypeno
                    ' The VAT sign follows the line total in the same way as GrouperDict: a
                    ' positive line stores negative VAT.
                    If (idet.linetotal_exc > 0) Then
                        lotstdetail.vatamount = Math.Abs(idet.vatamount) * exchrate * -1
                    Else : lotstdetail.vatamount = Math.Abs(idet.vatamount) * exchrate
                    End If
                    lotstdetail.origsellingprice = idet.unitprice_exc
                    lotstdetail.usereditno = edit_userno
                    lotstdetail.branchno = branchno
                    lotstdetail.warehouseno = idet.receiving_warehouseno
                    lotstdetail.projectno = Me.projectno
                    lotstdetail.lotno = lot.lotno
                    If custno IsNot Nothing Then lotstdetail.dbcrno = custno
                    ddx.Save(lotstdetail)
                Next
            Else
                Dim stdetail2 As Stdetail
                stdetail2 = New Stdetail
                stdetail2.auditno = auditno
                stdetail2.stdate = creditnotedate
                stdetail2.stockno = idet.stockno
                stdetail2.docrefno = creditnoteno
                stdetail2.module_ = module_
                stdetail2.description = idet.description
                stdetail2.unitno = idet.stock_unitno
                stdetail2.costprice = idet.costprice
                If idet.Stock.is_trade_in And idet.quantity > 0 Or idet.is_return Then
                    stdetail2.qty = Math.Abs(idet.quantity) * -1
                    stdetail2.debit = 0
                    stdetail2.credit = Math.Abs(idet.linetotal_exc * exchrate)
                Else
                    stdetail2.qty = Math.Abs(idet.quantity)
                    stdetail2.debit = Math.Abs(idet.linetotal_exc * exchrate)
                    stdetail2.credit = 0
                End If
                stdetail2.repno = empno
                stdetail2.vatno = idet.vattypeno
                If (idet.linetotal_exc > 0) Then
                    stdetail2.vatamount = Math.Abs(idet.vatamount) * exchrate * -1
                Else : stdetail2.vatamount = Math.Abs(idet.vatamount) * exchrate
                End If


                stdetail2.origsellingprice = idet.unitprice_exc
                stdetail2.usereditno = edit_userno
                stdetail2.branchno = branchno
                stdetail2.warehouseno = idet.receiving_warehouseno
                stdetail2.projectno = Me.projectno
                If custno IsNot Nothing Then stdetail2.dbcrno = custno
                stdetail2.is_consignment = idet.Stock.is_consignment
                ddx.Save(stdetail2)
            End If

            ' Each credited serial number is looked up by serial and stock number and stamped with
            ' this note's number.
            For Each serial As Inv_Creditnote_Detail_Serial In idet.Serials
                Dim serialno As St_Serial_Number = St_Serial_Number.ForSerialAndStockNo(ddx, serial.serialno, idet.stockno)
                serialno.creditnoteno = creditnoteno
                ddx.Save(serialno)
            Next

            If idet.Stock.is_giftvoucher Then

                Dim giftvouch As Inv_Gift_Voucher = Inv_Gift_Voucher.FindOrCreate(ddx, idet.giftvoucherno)
                Dim giftvouchtransaction As New Inv_Gift_Voucher_Transaction
                ' The refund to the voucher is capped at its balance and stored as a negative
                ' amount. For example, a line of 50 against a balance of 30 records -30 times the
                ' rate.
                giftvouchtransaction.amount = Math.Min(idet.linetotal_inc, giftvouch.balance) * exchrate * -1
                giftvouchtransaction.setCreditnote(Me)
                giftvouchtransaction.setGiftvoucher(giftvouch)
                ddx.Save(giftvouchtransaction)
                giftvouch.CalcBalance(ddx)
                ddx.Save(giftvouch)
            End If

            idet.Stock.loadGroup()

            ' The cost is unit cost times line quantity in the line's own unit, not converted to
            ' base units.
            Dim costprice As Decimal = idet.costprice * idet.quantity
            ' Trade-ins go to sales when they are service or non-stock items and to trade-in stock
            ' otherwise. Returns always post sales, plus stock and cost of sales for stocked
            ' items. Discount items post nothing here, and ordinary lines post sales, plus stock
            ' and cost of sales unless they are service, non-stock or consignment items.
            If idet.Stock.is_trade_in Then
                If idet.Stock.serviceitem Or idet.Stock.nsiitem Then
                    salesgrouper.addEntry(idet.Stock.Group.accountno_sales, idet.vattypeno, idet.linetotal_exc * exchrate, costprice, idet.vatamount * exchrate)
                Else
                    grouperStockOnInvoice.addEntry(idet.Stock.Group.accountno_stock, idet.vattypeno, idet.linetotal_exc * exchrate, costprice, idet.vatamount * exchrate)
                End If
            Else
                If idet.is_return Then
                    salesgrouper.addEntry(idet.Stock.Group.accountno_sales, idet.vattypeno, idet.linetotal_exc * exchrate, costprice, idet.vatamount * exchrate)
                    If idet.Stock.nsiitem Or idet.Stock.serviceitem Then
                        Continue For
                    Else
                        grouperstockwarehouse.addEntry(idet.Stock.Group.accountno_stock, costprice, round_cost_price)
                        grouperstockcos.addEntry(idet.Stock.Group.accountno_cos, costprice, round_cost_price)
                    End If
                Else
                    If idet.Stock.is_discount Then
                        Continue For
                    Else
                        salesgrouper.addEntry(idet.Stock.Group.accountno_sales, idet.vattypeno, idet.linetotal_exc * exchrate, costprice, idet.vatamount * exchrate)
                        If idet.Stock.serviceitem Or idet.Stock.nsiitem Or idet.Stock.is_consignment Then
                            Continue For

                        Else
                            grouperstockwarehouse.addEntry(idet.Stock.Group.accountno_stock, costprice, round_cost_price)
                            grouperstockcos.addEntry(idet.Stock.Group.accountno_cos, costprice, round_cost_price)
                        End If
                    End If

                End If
            End If


        Next
        ' total_totalex collects debit minus credit of every GL row written from here on. In
        ' balanced books it ends at zero, and any remainder goes into the adjustment entry near
        ' the end.
        Dim total_tax As Decimal = 0
        Dim total_totalex As Decimal = 0
        For Each ikey As Grouper In salesgrouper.Keys
            Dim saleandcost As _SalesAndCost = salesgrouper(ikey)
            saleandcost.costprice = AppCore.Utils.SmartRound(saleandcost.costprice)
            saleandcost.vatamount = AppCore.Utils.SmartRound(saleandcost.vatamount)
            saleandcost.linetotal_exc = AppCore.Utils.SmartRound(saleandcost.linetotal_exc)

            gl = New Gldetail
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            ' A positive sales total is debited because the credit note reverses a sale. A line of
            ' 100 with 15 VAT therefore debits sales 100 and adds 100 to total_totalex.
            If saleandcost.linetotal_exc > 0 Then
                gl.credit = 0
                gl.debit = Math.Abs(saleandcost.linetotal_exc)
            Else
                gl.credit = Math.Abs(saleandcost.linetotal_exc)
                gl.debit = 0
            End If
            total_totalex += gl.debit - gl.credit
            gl.description = "Credit Note " & Me.creditnoteno.ToString
            gl.docrefno = Me.creditnoteno
            gl.reference = reference
            gl.gldate = creditnotedate
            gl.module_ = module_
            gl.vatno = ikey.VatNo
            gl.vatamount = saleandcost.vatamount
            gl.accountno = ikey.AccountNo
            gl.usereditno = edit_userno
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
            ' Only groups that carry VAT feed accountgrouper. Passing the absolute VAT with the
            ' signed total re-creates the sign rule, so the example's -15 comes back as -15 for
            ' its VAT type.
            If saleandcost.vatamount = 0 Then Continue For
            accountgrouper.addEntry(ikey.VatNo, saleandcost.linetotal_exc, saleandcost.costprice, Math.Abs(saleandcost.vatamount))
        Next

        For Each ikey As Integer In grouperstockwarehouse.Keys
            Dim saleandcost As GrouperStock.GrouperStockInfo
            saleandcost = grouperstockwarehouse(ikey)
            saleandcost.CostPrice = AppCore.Utils.SmartRound(saleandcost.CostPrice)
            gl = New Gldetail
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            ' A positive stock cost is debited here, putting the stock value back onto the stock
            ' account.
            If saleandcost.CostPrice > 0 Then
                gl.credit = 0
                gl.debit = Math.Abs(saleandcost.CostPrice)
            Else
                gl.credit = Math.Abs(saleandcost.CostPrice)
                gl.debit = 0
            End If
            total_totalex += gl.debit - gl.credit
            gl.description = "Credit Note " & Me.creditnoteno.ToString
            gl.docrefno = Me.creditnoteno
            gl.reference = reference
            gl.gldate = creditnotedate
            gl.module_ = module_
            gl.accountno = ikey
            gl.usereditno = edit_userno
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
        Next

        For Each ikey As Integer In grouperstockcos.Keys
            Dim saleandcost As GrouperStock.GrouperStockInfo
            saleandcost = grouperstockcos(ikey)
            saleandcost.CostPrice = AppCore.Utils.SmartRound(saleandcost.CostPrice)
            gl = New Gldetail
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            ' Cost of sales takes the opposite side to stock, so the same positive cost is
            ' credited here and the two rows cancel out in total_totalex.
            If saleandcost.CostPrice > 0 Then
                gl.credit = Math.Abs(saleandcost.CostPrice)
                gl.debit = 0
            Else
                gl.credit = 0
                gl.debit = Math.Abs(saleandcost.CostPrice)
            End If

            total_totalex += gl.debit - gl.credit
            gl.description = "Credit Note " & Me.creditnoteno.ToString
            gl.docrefno = Me.creditnoteno
            gl.reference = reference
            gl.gldate = creditnotedate
            gl.module_ = module_
            gl.accountno = ikey
            gl.usereditno = edit_userno
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
        Next

        ' Trade-in stock lines are posted like sales, but VAT is set on the row only when it is
        ' non-zero, and only then is it rolled into accountgrouper.
        For Each ikey As Grouper In grouperStockOnInvoice.Keys
            Dim saleandcost As _SalesAndCost = grouperStockOnInvoice(ikey)
            saleandcost.costprice = AppCore.Utils.SmartRound(saleandcost.costprice)
            saleandcost.vatamount = AppCore.Utils.SmartRound(saleandcost.vatamount)
            saleandcost.linetotal_exc = AppCore.Utils.SmartRound(saleandcost.linetotal_exc)

            gl = New Gldetail
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            If saleandcost.linetotal_exc > 0 Then
                gl.credit = 0
                gl.debit = Math.Abs(saleandcost.linetotal_exc)
            Else
                gl.credit = Math.Abs(saleandcost.linetotal_exc)
                gl.debit = 0
            End If
            total_totalex += gl.debit - gl.credit
            gl.description = "Credit Note TradeIn" & Me.creditnoteno.ToString
            gl.docrefno = Me.creditnoteno
            gl.reference = reference
            gl.gldate = creditnotedate
            gl.module_ = module_
            gl.accountno = ikey.AccountNo
            gl.usereditno = edit_userno
            If saleandcost.vatamount <> 0 Then
                gl.vatamount = saleandcost.vatamount
                gl.vatno = ikey.VatNo

                accountgrouper.addEntry(ikey.VatNo, saleandcost.linetotal_exc, saleandcost.costprice, Math.Abs(saleandcost.vatamount))
            End If
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
        Next

        ' Posts one row per VAT type to that type's control account. Following the example, -15
        ' becomes a debit of 15 on the VAT control, leaving total_totalex at 115 before the
        ' customer and tender side is posted.
        For Each ikey As Integer In accountgrouper.Keys
            Dim saleandcost As _SalesAndCost = accountgrouper(ikey)
            saleandcost.costprice = AppCore.Utils.SmartRound(saleandcost.costprice)
            saleandcost.vatamount = AppCore.Utils.SmartRound(saleandcost.vatamount)
            saleandcost.linetotal_exc = AppCore.Utils.SmartRound(saleandcost.linetotal_exc)
            Dim vat As C_Vattable = C_Vattable.Load(ddx, ikey)
            ' The VAT type is loaded before the zero check, so a zero group still loads its record
            ' but writes nothing.
            If saleandcost.vatamount = 0 Then Continue For

            gl = New Gldetail
            gl.accountno = vat.ControlAccount(ddx)
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            If saleandcost.vatamount > 0 Then
                gl.credit = Math.Abs(saleandcost.vatamount)
                gl.debit = 0
                total_tax -= gl.credit
            Else : gl.credit = 0
                gl.debit = Math.Abs(saleandcost.vatamount)
                total_tax += gl.debit
            End If
            total_totalex += gl.debit - gl.credit

            gl.description = "VAT on credit note"
            gl.docrefno = Me.creditnoteno
            gl.reference = reference
            gl.gldate = creditnotedate
            gl.module_ = module_
            gl.usereditno = edit_userno
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
        Next

        Me.loadCust()
        ' Customers on a loyalty card get a detail row with the negated exclusive total in base
        ' currency, rounded to 2 places, and their points are then recalculated and saved.
        If Me.custno IsNot Nothing AndAlso Me.Cust.loyaltycard_typeno IsNot Nothing Then
            Dim new_loyalcard As New Customer.Db_Loyaltycard_Detail
            new_loyalcard._ddx = ddx
            new_loyalcard.customerno = Me.custno
            new_loyalcard.auditno = auditno
            new_loyalcard.datum = Me.creditnotedate
            new_loyalcard.edit_userno = ddx.ActiveUserNo
            new_loyalcard.repno = empno
            new_loyalcard.invoice_amount = AppCore.Utils.SmartRound(Me.totalex * -1 * exchrate, 2)
            new_loyalcard.creditnoteno = Me.creditnoteno
            new_loyalcard.invoiceno = Me.invoiceno
            new_loyalcard.edit_date = Date.Today
            new_loyalcard.CalcPoints()
            ddx.Save(new_loyalcard)
            Me.Cust.UpdateLoyaltyPoints(ddx)
            ddx.Save(Me.Cust)
        End If

        ' The on-account amount is credited to the debtors control when due is positive and
        ' debited otherwise, offsetting the debits posted above.
        If Me.amount_onaccount <> 0 Then
            Dim debtorsaccno As Integer
            debtorsaccno = _ddx.Config.GL_Debtor_Control
            gl = New Gldetail
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            If Me.due > 0 Then
                gl.credit = AppCore.Utils.SmartRound(Me.amount_onaccount * exchrate)
                gl.debit = 0
            Else : gl.credit = 0
                gl.debit = Math.Abs(AppCore.Utils.SmartRound(Me.amount_onaccount * exchrate))
            End If
            total_totalex += gl.debit - gl.credit
            gl.description = "Credit Note " & Me.creditnoteno.ToString
            gl.docrefno = Me.creditnoteno
            gl.reference = reference
            gl.gldate = creditnotedate
            gl.nota = note
            gl.module_ = module_
            gl.accountno = debtorsaccno
            gl.usereditno = edit_userno
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
        End If

        ' Cash notes ("C") get no customer ledger entry; only on-account notes ("A") do.
        If creditnotetype = "C" Then
        ElseIf creditnotetype = "A" Then

            Dim crndbdetail As New Customer.Dbdetail
            crndbdetail.__DoAutoAllocate = False

            crndbdetail.dbdate = Me.creditnotedate
            ' When the customer is paid by another account, the entry goes to that account and its
            ' dbcode starts the reference, for example "CODE INV-1234". Without one the reference
            ' starts with a single space.
            If Cust.paidbyno Is Nothing Then
                crndbdetail.custno = custno
            Else
                crndbdetail.custno = Cust.paidbyno
                crndbdetail.reference = Cust.dbcode
            End If
            crndbdetail.auditno = auditno
            crndbdetail.docrefno = Me.creditnoteno
            crndbdetail.description = note
            crndbdetail.reference = String.Format("{0} {1}", crndbdetail.reference, reference)
            crndbdetail.module_ = module_
            ' A positive due becomes a credit on the customer account and a negative due becomes a
            ' debit, both converted at the note's rate and rounded to 2 places.
            If Me.due > 0 Then
                crndbdetail.debit = 0
                crndbdetail.credit = AppCore.Utils.SmartRound(Me.due * exchrate, 2)
            Else
                crndbdetail.debit = AppCore.Utils.SmartRound(Math.Abs(Me.due * exchrate), 2)
                crndbdetail.credit = 0
            End If
            crndbdetail.nota = note
            crndbdetail.empno = empno
            crndbdetail.clerkno = empno
            crndbdetail.branchno = branchno
            crndbdetail.usereditno = edit_userno
            crndbdetail.editdate = Date.Now
            crndbdetail.projectno = Me.projectno
            If Me.invoiceno Is Nothing Then
                crndbdetail.allocationnote = String.Format("CRN #{0}", Me.creditnoteno)
            Else
                crndbdetail.allocationnote = String.Format("CRN #{0} for INV #{1}", Me.creditnoteno, Me.invoiceno)
            End If

            ddx.Save(crndbdetail)
            ' Only notes raised from an invoice with a positive on-account amount are allocated
            ' against that invoice. Otherwise the customer's own auto-allocation is run.
            If Me.invoiceno IsNot Nothing And Me.amount_onaccount > 0 Then
                'THIS WRITE BACK THE ALLOCATION ONTO THE INVOICE

                If Cust.allocation_type = Customer.CustomerAllocationTypes.Linked Then
                    ' For customers using linked allocation, an explicit link row is saved that
                    ' joins the invoice's debit entry to this credit entry for the on-account
                    ' amount.
                    Dim invdet As Customer.Dbdetail = Customer.Dbdetail.Find(ddx, "INV", Me.invoiceno)
                    If Not (invdet Is Nothing) Then
                        Dim newdet As New Customer.Dbdetaillinkedallocation
                        newdet.debit_detailno = invdet.dbdetailno
                        newdet.credit_detailno = crndbdetail.dbdetailno
                        newdet.custno = Me.custno
                        newdet.allocation_debit = Me.amount_onaccount
                        newdet.allocation_credit = Me.amount_onaccount
                        newdet.reason = crndbdetail.allocationnote
                        ddx.Save(newdet)
                    End If
                End If
                ' The SQL adds the on-account amount to the invoice entry's allocations by passing
                ' allocations + @amt and debit to minvalue. It appends the allocation note after a
                ' comma, or uses it alone when there is no note yet, and LEFT cuts the result to
                ' 128 characters.
                ddx.runSQL("UPDATE dbdetail SET allocations=minvalue(allocations+@amt,debit),allocationnote = LEFT(coalesce(allocationnote || ',','') || @allocationnote,128) WHERE MODULE = 'INV' AND DOCREFNO=@invno", New With {.amt = Me.amount_onaccount, .invno = Me.invoiceno, .allocationnote = crndbdetail.allocationnote})
            Else : Cust.AutoAllocateIfShould(ddx)
            End If

        End If

        ' Cash, card and other tenders post to the cash control account, while cheque and direct
        ' bank tenders post to the bank account. Both totals are converted and rounded before
        ' posting.
        Dim cash_totalex As Decimal = 0
        cash_totalex += Me.amount_cash
        cash_totalex += Me.amount_creditcard
        cash_totalex += Me.amount_debitcard
        cash_totalex += Me.amount_other

        Dim chq_totalex As Decimal = 0
        chq_totalex += Me.amount_cheque
        chq_totalex += Me.amount_directbank

        cash_totalex = AppCore.Utils.SmartRound(cash_totalex * exchrate)
        chq_totalex = AppCore.Utils.SmartRound(chq_totalex * exchrate)

        Dim all_totalex As Decimal = cash_totalex + chq_totalex
        If cash_totalex <> 0 Then
            Dim cashaccno As Integer
            cashaccno = _ddx.Config.GL_Cash_Control
            gl = New Gldetail
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            ' Only one side is set, so the other side keeps whatever value a new Gldetail starts
            ' with.
            If Me.due > 0 Then
                gl.credit = Math.Abs(cash_totalex)
            Else : gl.debit = Math.Abs(cash_totalex)
            End If
            total_totalex += gl.debit - gl.credit
            gl.description = "Credit Note " & Me.creditnoteno.ToString
            gl.docrefno = Me.creditnoteno
            gl.gldate = creditnotedate
            gl.nota = note
            gl.module_ = module_
            gl.accountno = cashaccno
            gl.usereditno = edit_userno
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
        End If

        If chq_totalex <> 0 Then
            Dim bankaccno As Integer
            bankaccno = _ddx.Config.GL_Bank
            ' A positive "invoice.payment.eft.bankglaccountno" setting replaces the default bank
            ' account.
            If _ddx.Config.getConfigInt("invoice.payment.eft.bankglaccountno") > 0 Then
                bankaccno = _ddx.Config.getConfigInt("invoice.payment.eft.bankglaccountno")
            End If
            gl = New Gldetail
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            If Me.due > 0 Then
                gl.credit = Math.Abs(chq_totalex)
            Else : gl.debit = Math.Abs(chq_totalex)
            End If
            total_totalex += gl.debit - gl.credit
            gl.description = "Credit Note " & Me.creditnoteno.ToString
            gl.docrefno = Me.creditnoteno
            gl.gldate = creditnotedate
            gl.nota = note
            gl.module_ = module_
            gl.accountno = bankaccno
            gl.usereditno = _ddx.ActiveUserNo
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
        End If

        ' For on-account notes that also paid money out, a separate "CRNPAY" customer entry
        ' records the payout. With a positive due it is a debit that is also marked as fully
        ' allocated; allocations is set between __LoadingMode True and False.
        If all_totalex <> 0 AndAlso creditnotetype = "A" Then
            Dim oustandingtillchq_dbdetail As New Customer.Dbdetail

            oustandingtillchq_dbdetail.dbdate = Me.creditnotedate
            If Cust.paidbyno Is Nothing Then
                oustandingtillchq_dbdetail.custno = custno
            Else
                oustandingtillchq_dbdetail.custno = Cust.paidbyno
                oustandingtillchq_dbdetail.reference = Cust.dbcode
            End If

            oustandingtillchq_dbdetail.auditno = auditno
            oustandingtillchq_dbdetail.docrefno = Me.creditnoteno
            oustandingtillchq_dbdetail.reference = String.Format("{0} {1}", oustandingtillchq_dbdetail.reference, reference)
            oustandingtillchq_dbdetail.description = "Cash/Cheque payout on credit note"
            oustandingtillchq_dbdetail.allocationnote = String.Format("Credit Note #{0} Payment", Me.creditnoteno)

            oustandingtillchq_dbdetail.module_ = "CRNPAY"


            If Me.due > 0 Then
                oustandingtillchq_dbdetail.debit = Math.Abs(all_totalex)
                oustandingtillchq_dbdetail.credit = 0
                oustandingtillchq_dbdetail.__LoadingMode = True
                oustandingtillchq_dbdetail.allocations = Math.Abs(all_totalex)
                oustandingtillchq_dbdetail.__LoadingMode = False
            Else
                oustandingtillchq_dbdetail.debit = 0
                oustandingtillchq_dbdetail.credit = Math.Abs(all_totalex)
            End If

            oustandingtillchq_dbdetail.empno = empno
            oustandingtillchq_dbdetail.clerkno = empno
            oustandingtillchq_dbdetail.branchno = branchno
            oustandingtillchq_dbdetail.usereditno = edit_userno
            oustandingtillchq_dbdetail.editdate = Date.Now
            oustandingtillchq_dbdetail.projectno = Me.projectno
            ddx.Save(oustandingtillchq_dbdetail)
            If Cust.allocation_type = Customer.CustomerAllocationTypes.Linked Then
                ' For linked-allocation customers, the payout entry is linked to the note's "CRN"
                ' entry, with debit and credit sides chosen by the sign of due and the payout
                ' total used for both amounts.
                Dim debitdet As Customer.Dbdetail = Customer.Dbdetail.Find(ddx, "CRN", Me.creditnoteno)
                If Not (debitdet Is Nothing) Then
                    Dim newdet As New Customer.Dbdetaillinkedallocation
                    If Me.due > 0 Then
                        newdet.debit_detailno = oustandingtillchq_dbdetail.dbdetailno
                        newdet.credit_detailno = debitdet.dbdetailno
                    Else
                        newdet.debit_detailno = debitdet.dbdetailno
                        newdet.credit_detailno = oustandingtillchq_dbdetail.dbdetailno
                    End If
                    newdet.custno = Me.custno
                    newdet.allocation_debit = Math.Abs(all_totalex)
                    newdet.allocation_credit = Math.Abs(all_totalex)
                    newdet.reason = oustandingtillchq_dbdetail.allocationnote
                    ddx.Save(newdet)
                End If
            End If
        End If

        Dim amount_vat As Decimal
        amount_vat = 0
        ' A remainder that is non-zero but smaller than 0.005, such as 0.003, stops the posting
        ' with an exception instead of being posted as an adjustment.
        If Math.Abs(total_totalex) > 0 And System.Convert.ToDouble(Math.Abs(total_totalex)) < 0.005 Then
            Throw New InvalidBizException("Rounding Truncation Error")
        End If
        ' Any remainder balances the journal. A positive remainder goes to the "gl.acc.sales"
        ' account and a negative one to "gl.acc.stock". When the note has tax, the VAT part is
        ' split out with amountFromInclusive and posted to the NormalOutput control account.
        If total_totalex <> 0 Then
            Dim finalaccno As Integer
            If total_totalex > 0 Then
                finalaccno = _ddx.Config.getConfigInt("gl.acc.sales")
            Else
                finalaccno = _ddx.Config.getConfigInt("gl.acc.stock")
            End If

            If (Me.taxtotal) <> 0 Then
                amount_vat = ostax.amountFromInclusive(total_totalex)
                amount_vat = AppCore.Utils.SmartRound(amount_vat)
                If (amount_vat <> 0) Then
                    gl = New Gldetail
                    gl.accountno = ostax.ControlAccount(ddx)
                    gl.auditno = auditno
                    gl.branchno = Me.branchno
                    gl.projectno = Me.projectno
                    If amount_vat > 0 Then
                        gl.credit = Math.Abs(amount_vat)
                        gl.debit = 0
                    Else : gl.credit = 0
                        gl.debit = Math.Abs(amount_vat)
                    End If
                    gl.description = "VAT effect of Discount and Rounding"
                    gl.docrefno = Me.creditnoteno
                    gl.gldate = creditnotedate
                    gl.module_ = "CRN"
                    gl.usereditno = edit_userno
                    gl.dbcrno = coalesce(custno, 0)
                    ddx.Save(gl)
                End If
            End If

            gl = New Gldetail
            gl.auditno = auditno
            gl.branchno = Me.branchno
            gl.projectno = Me.projectno
            ' The rest of the remainder is posted on the side that cancels it: a positive net
            ' becomes a credit.
            If total_totalex - amount_vat > 0 Then
                gl.credit = Math.Abs(total_totalex - amount_vat)
            Else : gl.debit = Math.Abs(total_totalex - amount_vat)
            End If
            gl.description = "Adjustment For Discount and Rounding"
            gl.docrefno = Me.creditnoteno
            gl.gldate = creditnotedate
            gl.nota = note
            gl.module_ = "CRN"
            gl.accountno = finalaccno
            gl.usereditno = edit_userno
            ' The empty Then branch is deliberate: VAT details are attached to the adjustment only
            ' when due is zero or positive, with the VAT sign following the side the row was
            ' posted on.
            If Me.due < 0 Then
            Else
                If amount_vat <> 0 Then
                    If gl.debit > gl.credit Then
                        gl.vatamount = -1 * Math.Abs(amount_vat)
                    Else
                        gl.vatamount = Math.Abs(amount_vat)
                    End If
                    gl.vatno = ostax.vatno
                End If
            End If
            gl.dbcrno = coalesce(custno, 0)
            ddx.Save(gl)
        End If


        ' The till transaction stores each tender negated in base currency. Its total adds up
        ' cash, credit card, debit card and other only, so direct bank is stored on its own but
        ' left out of the total, and cheques appear only as chequeno.
        Dim till As New Inv_Till_Transaction
        till.Init(ddx)
        till.auditno = auditno
        till.setCreditnote(Me)
        till.tillno = Me.tillno
        till.amount_cash = Me.amount_cash * -1 * exchrate
        till.amount_creditcard = Me.amount_creditcard * -1 * exchrate
        till.amount_debitcard = Me.amount_debitcard * -1 * exchrate
        till.amount_directbank = Me.amount_directbank * -1 * exchrate
        till.amount_other = Me.amount_other * -1 * exchrate
        till.chequeno = Me.chequeno
        till.total = (Me.amount_cash + Me.amount_creditcard + Me.amount_debitcard + Me.amount_other) * -1 * exchrate
        till.transaction_date = Me.transactiondate
        till.branchno = Me.branchno
        till.projectno = Me.projectno
        ddx.Save(till)

        ' The audit check runs before auditno is stored on the note, so if it throws, Process
        ' rolls back and the note is still unposted.
        BValidation.AssertCheckAudit(ddx, auditno)

        C_Security_Log.SetDocRefNoFromUniqueID(ddx, creditnoteno, unique_id)

        ' Storing the audit number marks the note as posted, after which Calc leaves its figures
        ' alone and _Process refuses to run again.
        Me.auditno = auditno
        ddx.Save(Me)

        ' The detail lines are saved after the header and ledgers, and the first save scope is
        ' closed before the invoice write-back opens its own.
        Me.Details.Save(ddx)
        ddx.EndSave()
        If Not (Me.invoiceno Is Nothing) Then
            '--here we writeback the total from total quantity on the client to the invoicedetail.quantity_creditnoted extension.
            ddx.BeginSave()
            ' Quantities are summed per stock number, so two lines of the same item with 2 and 3
            ' give 5. Zero-quantity lines were already deleted above, so only credited lines add
            ' to the sums.
            Dim itempair As New Dictionary(Of Integer, Decimal)

            For Each idet As Inv_Creditnote_Detail In Me.Details
                itempair(idet.stockno) = 0
            Next

            For Each sameitem As Inv_Creditnote_Detail In Me.Details
                itempair(sameitem.stockno) = itempair(CInt(sameitem.stockno)) + sameitem.quantity
            Next

            ' The invoice and its lines are reloaded through the posting context before the
            ' credited quantities are added to them.
            loadInvoice()
            Me.Invoice.Details.Load(ddx)

            For Each ikey As Integer In itempair.Keys
                Dim qty As Decimal = itempair(ikey)
                ' Each item's credited total is spread over the invoice lines for that item in
                ' list order, and each line takes at most its own not yet credited quantity. For
                ' example, 5 credited against uncredited lines of 3 and 4 gives 3 and then 2. Any
                ' excess beyond the invoice lines is not written anywhere.
                For Each idet As Inv_Invoice_Detail In Me.Invoice.Details
                    If idet.stockno Is Nothing Then Continue For
                    If idet.stockno <> ikey Then Continue For
                    If qty <= 0 Then Continue For
                    Dim remaining As Decimal = Math.Max(idet.quantity - idet.quantity_creditnoted, 0)
                    idet.quantity_creditnoted += Math.Min(remaining, qty)
                    qty -= Math.Min(remaining, qty)
                Next
            Next


            Me.Invoice.Details.Save(ddx)
            ddx.EndSave()
        End If
    End Sub

    ''' <summary>
    ''' Posts the note in a fresh context derived from ctx, or in a new one when ctx is Nothing. It
    ''' then updates stock levels for every line, each in its own transaction.
    ''' </summary>
    Sub Process(Optional ByVal ctx As MelreDorContext = Nothing)
        Dim ddx As MelreDorContext

        If ctx Is Nothing Then
            ddx = Main.newMelreDorContext()
        Else
            ddx = Main.newMelreDorContext(ctx)
        End If

        Try
            ddx.BeginSave()
            _Process(ddx)
            ddx.EndSave()
        Catch deadlockex As DatabaseDeadlockException
            Dim crnno As Integer = Me.creditnoteno
            Console.WriteLine(String.Format("DatabaseDeadlock {0} {1}", crnno, deadlockex.Message), deadlockex)
            ddx.RollbackTransaction()
            Me.creditnoteno = crnno
            Me.__forceInsert = True
            Me.auditno = Nothing
            Process()
            Exit Sub
        Catch ex As Exception
            ' Any other failure gets the same reset so the note can be posted again later, and the
            ' exception is then rethrown.
            Dim crnno As Integer = Me.creditnoteno
            ddx.RollbackTransaction()
            Me.creditnoteno = crnno
            Me.__forceInsert = True
            Me.auditno = Nothing
            Throw
        End Try

        ' Stock levels are updated after the main posting, one line per transaction. A deadlock
        ' retries the same line after a pause of min(trycount * 100, 2000) ms plus 0 to 99 ms of
        ' random jitter; for example, trycount 3 waits 300 to 399 ms. trycount is never reset, so
        ' later lines start with longer pauses.
        Dim success As Boolean = False
        Dim trycount As Integer = 0
        For Each idet As Inv_Creditnote_Detail In Me.Details
            success = False
            While success = False
                Try
                    ddx.BeginSave(True, True)
                    idet.loadStock()
                    Dim stockitem = idet.Stock
                    Dim qty As Decimal

                    If stockitem.is_lot_tracking Then
                        For Each lot In idet.Lots

                            ' Quantities are converted to base units, so 2 of a 12-per-box unit
                            ' gives 24. A trade-in line with positive quantity, or a return line,
                            ' is negated, which makes the stock go out instead of in.
                            qty = lot.quantity * idet.Stock_Unit.unit_quantity
                            ' Quantities are negated under the same (trade-in And quantity > 0) Or
                            ' return rule used for the stock ledger rows.
                            If idet.Stock.is_trade_in And idet.quantity > 0 Or idet.is_return Then
                                qty = qty * -1
                            End If
                            stockitem.OnInvoice(ddx, idet.receiving_warehouseno, qty, lot.lotno, Nothing, 0)
                        Next
                    Else
                        qty = idet.quantity * idet.Stock_Unit.unit_quantity
                        If idet.Stock.is_trade_in And idet.quantity > 0 Or idet.is_return Then
                            qty = qty * -1
                        End If

                        stockitem.OnInvoice(ddx, idet.receiving_warehouseno, qty, Nothing, Nothing, 0)
                    End If

                    ' Trade-ins update the item's bought date and everything else updates its sold
                    ' date, both set to the credit note date.
                    If idet.Stock.is_trade_in Then
                        idet.Stock.datebought = creditnotedate
                    Else
                        idet.Stock.datesold = creditnotedate
                    End If

                    ddx.Save(stockitem)
                    ddx.EndSave(True)
                    success = True
                Catch ex As DatabaseDeadlockException
                    ddx.RollbackTransaction()
                    success = False
                    Dim sleeptime As Integer = Math.Min(trycount * 100, 2000) + AppCore.Utils.GetSharedRandom.Next(0, 100)
                    Console.WriteLine("CRN {0} stock levels deadlock - retry #{1} sleeptime:{2}", Me.creditnoteno, trycount, sleeptime)
                    Threading.Thread.Sleep(sleeptime)
                    trycount += 1
                Catch ex As Exception
                    ddx.RollbackTransaction()
                    AppCore.Utils.PreserveStackTrace(ex)
                    Throw New UnableToCalcStockLevels(ex.Message, ex)
                End Try
            End While
        Next
    End Sub

    Sub SelectAll()

        For Each idet As Inv_Creditnote_Detail In Me.Details
            idet.Selected = True
        Next

    End Sub

    ''' <summary>
    ''' List changes without a property, such as lines being added or removed, are forwarded as
    ''' "detail_" with an empty name.
    ''' </summary>
    Private Sub Details_ListChanged(sender As Object, e As ComponentModel.ListChangedEventArgs) Handles Details.ListChanged
        If e.PropertyDescriptor IsNot Nothing Then
            DetailChanged(e.PropertyDescriptor.Name)
        Else : DetailChanged("")
        End If
    End Sub

    ''' <summary>
    ''' Fills in due_vat from taxtotal for loaded notes that have tax but no stored due_vat.
    ''' </summary>
    Private Sub Inv_Creditnote_AfterLoad() Handles Me.AfterLoad
        If due_vat = 0 And taxtotal <> 0 Then
            due_vat = taxtotal
        End If
    End Sub

    ''' <summary>
    ''' Reacts to header changes. A new customer brings in its defaults and clears the addresses. A
    ''' changed discount amount resets the percentage, a changed currency fetches the rate, and a
    ''' changed warehouse is pushed to every line. Calc then runs after every change, and any
    ''' exception it throws is ignored here.
    ''' </summary>
    Private Sub Inv_Creditnote_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        If e.PropertyName = "custno" And custno IsNot Nothing Then
            loadCust()
            Me.discount_percent = Cust.discountrate
            If Cust.taxsystemno IsNot Nothing Then
                taxsystemno = Cust.taxsystemno
                loadTaxsystem()
            End If
            If Cust.branchno IsNot Nothing Then
                branchno = Cust.branchno
            End If
            If Cust.defaultwarehouseno IsNot Nothing Then
                receiving_warehouseno = Cust.defaultwarehouseno
            End If
            ' With "invoice.default_to_customer_rep" on, which is the default passed, the
            ' customer's rep becomes empno when there is one. In every other case the active user
            ' does.
            If _ddx.Config.getConfigBool("invoice.default_to_customer_rep", True) Then
                If Cust.rep_empno IsNot Nothing Then
                    'may need to be switched to the clerk
                    empno = Cust.rep_empno
                Else
                    empno = _ddx.ActiveUserNo
                End If
            Else
                empno = _ddx.ActiveUserNo
            End If
            If Cust.currencyno IsNot Nothing Then currencyno = Cust.currencyno
            Me.customer_address = Nothing
            Me.customer_billing_addressno = Nothing
            Me.customer_delivery_addressno = Nothing

        End If

        If e.PropertyName = "discount_amount" And totalex > 0 Then
            ' The percentage is worked back from the amount to one decimal place. For example, 15
            ' off a totalex of 300 gives 5.
            discount_percent = AppCore.Utils.SmartRoundPreferRoundNumber(discount_amount / totalex * 100, 1)
        End If
        If e.PropertyName = "currencyno" Then
            If currencyno IsNot Nothing Then
                Dim appcurrencyno As Integer = _ddx.Config.getConfigInt("app.currency.default")
                If currencyno = appcurrencyno Then
                    currency_roe_default = 1
                Else
                    ' The rate is fetched from the application default currency to the selected
                    ' one, and a returned rate of 0 is replaced by 1.
                    currency_roe_default = C_Currency.GetMulExchangeRate(_ddx, _ddx.Config.getConfigInt("app.currency.default"), currencyno)
                    If currency_roe_default = 0 Then currency_roe_default = 1
                End If
            Else : currency_roe_default = 1
            End If
        End If
        If e.PropertyName = "receiving_warehouseno" Then
            For Each itm As Inv_Creditnote_Detail In Me.Details
                itm.receiving_warehouseno = receiving_warehouseno
            Next
        End If
        Try
            Me.Calc()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns "-" when no context is set, and falls back to the context's default currency when
    ''' the note has none.
    ''' </summary>
    ReadOnly Property CurrencyName As String
        Get
            If Me._ddx Is Nothing Then Return "-"
            If Not (currencyno Is Nothing) Then
                loadCurrency()
                Return Currency.description
            Else : Return _ddx.DefaultCurrency.description
            End If
        End Get
    End Property

    ''' <summary>
    ''' Follows the same fallbacks as CurrencyName but returns the ISO code.
    ''' </summary>
    ReadOnly Property CurrencyCode As String
        Get
            If Me._ddx Is Nothing Then Return "-"
            If Not (currencyno Is Nothing) Then
                loadCurrency()
                Return Currency.iso_currency_code
            Else : Return _ddx.DefaultCurrency.iso_currency_code
            End If

        End Get
    End Property

    ''' <summary>
    ''' MemberwiseClone copies field references, so the copy shares the same Details list and loaded
    ''' related objects as the original.
    ''' </summary>
    Function ShallowCopy() As Inv_Creditnote
        Return MemberwiseClone()
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return creditnoteno
    End Function

    ''' <summary>
    ''' Always returns Nothing, so no local id is ever found for a transport id.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return Nothing
    End Function

    ''' <summary>
    ''' Exports the header fields together with "[creditnote.id]", which holds the credit note
    ''' number, and "[lines]", which holds each detail line's own dictionary.
    ''' </summary>
    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim res As Dictionary(Of String, Object) = TransportDictionary(Of Inv_Creditnote)(Me)
        res("[creditnote.id]") = Me.TransportID
        Dim oLines As New List(Of Dictionary(Of String, Object))
        Me.Details.Load()
        For Each loadDetail As Inv_Creditnote_Detail In Me.Details
            oLines.Add(loadDetail.GetTransportableDictionary)
        Next
        res("[lines]") = oLines
        Return res
    End Function

    ''' <summary>
    ''' Rebuilds a note from an exported dictionary with change events suspended, so the custno and
    ''' currency handlers and Calc do not fire while fields are set. _ddx must already be set
    ''' because Init is called with it. The source number goes into the note as "CRN" plus the id,
    ''' and each line is initialised, loaded and linked to this note.
    ''' </summary>
    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        Me.SuspendPropertyChangeEvent()
        Me.Init(_ddx)

        BaseLoadFromTransportableDictionary(Of Inv_Creditnote)(Me, d)
        If d.ContainsKey("[creditnote.id]") Then
            Me.note = String.Format("CRN{0}", d("[creditnote.id]"))
        End If

        For Each ld As Dictionary(Of String, Object) In d("[lines]")
            Dim det As New Inv_Creditnote_Detail
            det.Init(Me._ddx)
            det.LoadFromTransportableDictionary(ld)
            det.setCreditnote(Me)
            Me.Details.Add(det)
        Next
        Me.ResumePropertyChangeEvent()
    End Sub

    ''' <summary>
    ''' Fills the billing/delivery address with defaults for the customer
    ''' if there is no address already set and the customer is selected
    ''' </summary>
    ''' <remarks>Made for the invoice print template to fill the address if the setting
    ''' 'Fill on preview with default address' has been selected</remarks>
    Public Sub AutoFillAddressForReport()

        If custno Is Nothing Then Exit Sub

        ' An address already present is never replaced. The selected billing address takes
        ' precedence, and the customer's default billing address is used when none is selected.
        If String.IsNullOrEmpty(customer_address) Then
            If customer_billing_addressno IsNot Nothing Then
                customer_address = Me.Customer_Billing_Address.asString
            ElseIf Cust.BillingAddress IsNot Nothing Then
                customer_address = Cust.BillingAddress.asString
            End If
        End If
    End Sub

End Class
End Namespace
