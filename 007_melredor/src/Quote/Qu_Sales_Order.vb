' Holds a sales order together with its detail lines and attached images, and keeps its totals,
' flags and stock movements in step with them. New orders get defaults from configuration in Init,
' or are built from a quote, an invoice, an exported SIE JSON file or a transport dictionary.
' Property changes go through _PropertyChanged, and line quantity changes come back through
' DetailChanged; both paths end in Calc, which refreshes totals and the fulfilment flags. isValid
' runs the invoice rules, then the customer, tax, warehouse and required-field checks, then each
' line, and stops at the first failure. ProcessPacking moves stock between the sending and packing
' warehouses to match packed quantities, all inside one save transaction. The shared functions
' total the outstanding deposits and amounts of a customer's other open orders.
Imports AppCore
Imports melredor.Accounting
Imports melredor.Invoice
Imports melredor.Common
Imports melredor.Quote

Namespace Quote
''' <summary>
''' Implements the stock-related interface through addLine(ddx, stockno, unitno), the image
''' interfaces through the Images list, and the transport interfaces through
''' GetTransportableDictionary and LoadFromTransportableDictionary.
''' </summary>
Public Class Qu_Sales_Order
    Inherits DD.Quote.Qu_Sales_Order
    Implements IStockRelatedMain(Of Qu_Sales_Order_Detail), IHasDocImage, IHasDocImageHelperSupport, ITransportable, ITransportableDictionary

    ''' <summary>
    ''' Lines are keyed by salesorderno, with "orderer" as the ordering field. Details_ListChanged
    ''' rewrites orderer to each line's list index after an add, delete or move, so orderer always
    ''' follows list position.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of Qu_Sales_Order, Qu_Sales_Order_Detail)("salesorderno", Me, "orderer")
    ''' <summary>
    ''' Images share the same key but have no ordering field. getDocImages loads them on demand
    ''' before handing them out.
    ''' </summary>
    Public WithEvents Images As New MelreDorDetailBindingList(Of Qu_Sales_Order, Qu_Sales_Order_Image)("salesorderno", Me, Nothing)
    ''' <summary>
    ''' When False, CheckRules and the rules step of isValid are skipped. InitFromQuote and
    ''' UpdateFromInvoice turn it off while they copy lines and turn it back on afterwards.
    ''' </summary>
    Public __Check_Rules As Boolean = True

    ''' <summary>
    ''' Must run before the order is used, because most members read _ddx. It is stored first
    ''' because the property assignments below fire _PropertyChanged, and that handler reads
    ''' _ddx.Config and calls Calc.
    ''' </summary>
    Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx
        Details.NewMaster()

        setTaxsystem(ddx.DefaultTaxSystem)
        ' Only a configured default invoice type of "C" gives a cash order; any other value gives
        ' "A". isValid later requires a customer for "A" and forbids one for "C".
        If ddx.Config.getConfigStr("invoice.type.default", True) = "C" Then
            paytype = "C"
        Else
            paytype = "A"
        End If

        orderdate = Date.Today
        created_datetime = Date.Now

        ' rep
        If ddx.ActiveUser IsNot Nothing Then
            repno = ddx.ActiveUser.empno
            employeeno = ddx.ActiveUser.empno
        End If

        ' branch
        setBranch(ddx.DefaultBranch)

        ' follow up date
        followupdate = Date.Today.AddDays(ddx.Config.getConfigInt("salesorder.followup.x_days"))
        ' The status is set only when the configured status number is positive; zero or an unset
        ' value leaves the base default untouched.
        If ddx.Config.getConfigInt("salesorder.newdefault.status1no") > 0 Then
            salesorderstatusno = ddx.Config.getConfigInt("salesorder.newdefault.status1no")
        End If
        sending_warehouseno = ddx.DefaultWarehouseno
        ' coalesceNonZero picks between the invoice-level and the app-level default currency
        ' settings.
        currencyno = AppCore.Utils.coalesceNonZero(ddx.Config.getConfigInt("invoice.currency.default"), ddx.Config.getConfigInt("app.currency.default"))
        allow_abovemaxdiscount = False
        ' New orders never allow discounts above the maximum, while the below-cost, below-markup
        ' and negative-stock permissions come from configuration. A quote copy overwrites the
        ' first three.
        allow_belowcost = ddx.Config.getConfigBool("salesorder.line.allow_below_cost", True)
        allow_belowminstgroupmarkup = ddx.Config.AllowBelowStockGroupMinMarkup
        creditlimit_bypass_approved = False
        allow_negativestock = ddx.Config.Stock_Allow_Negative


        ' The ETA is filled only for a positive day count: 3 on 10 May gives 13 May. Otherwise it
        ' stays empty, and CheckRequired rejects that when an ETA is required.
        Dim eta_after_x_days As Integer = ddx.Config.getConfigInt("salesorder.default.eta_after_x_days")
        If eta_after_x_days > 0 Then
            estimated_time_arrival = Date.Today.AddDays(eta_after_x_days)
        End If


        ' Called directly so a brand-new order is stamped with the editing user and time before
        ' any save event.
        _ModifiedBeforeSave()

    End Sub

    ''' <summary>
    ''' Adds a grouper (heading) line to this order. A negative insertidx becomes 0, and an empty
    ''' list takes the line by Add whatever the index. Calc and CheckRules are not run here.
    ''' </summary>
    Public Function addHeadingLine(ByVal insertidx As Integer) As Qu_Sales_Order_Detail
        Dim ln As New Qu_Sales_Order_Detail
        ln.setSalesorder(Me)
        ln._ddx = _ddx
        ln.is_grouper = True
        insertidx = Math.Max(0, insertidx)
        If Details.Count = 0 Then
            Details.Add(ln)
        Else
            Details.Insert(insertidx, ln)
        End If

        Return ln

    End Function

    '
    ' This is not via settings
    '
    Public Sub RefreshCustomer()
        ' Does nothing without a customer. Otherwise it reloads the customer through loadCustomer
        ' with the flags shown, then runs Calc so totals reflect the reloaded record.
        If customerno Is Nothing Then Return
        loadCustomer(True, False)
        ' Update
        Calc()
    End Sub

    ''' <summary>
    ''' Walks the lines in list order. Each grouper line starts a new group: its description becomes
    ''' the heading and the group id goes up by one, and every following line takes that heading and
    ''' id. For lines [H"A", x, H"B", y], x gets ("A",1) and y gets ("B",2); lines before the first
    ''' heading get "" and 0.
    ''' </summary>
    Public Sub UpdateGroupHeadings()

        Dim grouper As String = ""
        Dim grouperid = 0
        For Each ln In Details
            If ln.is_grouper Then
                ln.group_heading = ln.description
                grouper = ln.group_heading
                grouperid += 1
            End If
            ln.group_heading = grouper
            ln.Group_ID = grouperid
        Next
    End Sub

    ''' <summary>
    ''' Copy followed by Clear gives an empty list of the same kind. The same line objects, minus
    ''' headings, are then added to it, so changes made through the result reach this order's lines.
    ''' </summary>
    Public Function DetailsWithoutGroupHeadings() As MelreDorDetailBindingList(Of Qu_Sales_Order, Qu_Sales_Order_Detail)
        Dim result = Details.Copy
        result.Clear()
        For Each ln In Details
            If ln.is_grouper Then
            Else
                result.Add(ln)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' As DetailsWithoutGroupHeadings, but keeps only lines with a positive QtyLeftToPack, so fully
    ''' packed lines are excluded.
    ''' </summary>
    Public Function DetailsWithoutGroupHeadingsAndWithQtyLeft() As MelreDorDetailBindingList(Of Qu_Sales_Order, Qu_Sales_Order_Detail)
        Dim result = Details.Copy
        result.Clear()
        For Each ln In Details
            If ln.is_grouper Then
            ElseIf ln.QtyLeftToPack > 0 Then
                result.Add(ln)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' As DetailsWithoutGroupHeadings, but keeps only lines whose prep ticket has not been printed.
    ''' </summary>
    Public Function UnprintedDetails() As MelreDorDetailBindingList(Of Qu_Sales_Order, Qu_Sales_Order_Detail)
        Dim result = Details.Copy
        result.Clear()
        For Each ln In Details
            If ln.is_grouper Then
            ElseIf ln.is_prepticket_printed = False Then
                result.Add(ln)
            End If
        Next
        Return result
    End Function

#Region "Quote2SO"

    ''' <summary>
    ''' Sets is_invoice_now on lines that are not completely invoiced and report CanBeFilled. Flags
    ''' that are already set are never cleared here.
    ''' </summary>
    Public Sub CheckLinesThatCanBeInvoiced()
        For Each ln In Details
            If Not ln.CompletelyInvoiced And ln.CanBeFilled Then
                ln.is_invoice_now = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Heading lines are always flagged so they travel with the invoiced lines. Other lines are
    ''' flagged when not completely invoiced and either holding allocated stock or belonging to a
    ''' stock item marked is_discount, serviceitem or nsiitem.
    ''' </summary>
    Public Sub CheckLinesThatCanHasBeenAllocated()
        For Each ln In Details
            If ln.is_grouper Then
                ln.is_invoice_now = True
            ElseIf Not ln.CompletelyInvoiced And (ln.quantity_allocated > 0 Or ln.Stock.is_discount Or ln.Stock.serviceitem Or ln.Stock.nsiitem) Then
                ln.is_invoice_now = True
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns True as soon as any line has a positive packed quantity.
    ''' </summary>
    Public Function HasPackedLines() As Boolean
        For Each d In Details
            If d.quantity_packed > 0 Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns True as soon as one line is both not completely invoiced and holding allocated
    ''' stock.
    ''' </summary>
    Public Function HasLinesToInvoice() As Boolean
        For Each d In Details
            If Not d.CompletelyInvoiced And d.quantity_allocated > 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' 2012-06-15
    ''' All lines has must be invoiced in full
    ''' may have cancelled items
    ''' 2012-07-14 changed to match
    ''' </summary>
    ''' <remarks></remarks>
    Function IsComplete() As Boolean
        ' Any line that is not CompletelyInvoiced makes the order incomplete. An order with no
        ' lines counts as complete.
        For Each d In Details
            ' 2012-07-14: CancelledAndInvoicedTotalQty
            If Not d.CompletelyInvoiced Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Copies a quote into a new order. The quote is marked won and completed first, then Init
    ''' applies defaults, and the quote's header values override them. Only won lines and headings
    ''' are copied, with rules off so each Add does not run the rules. isValid is then called for
    ''' its side effect of recording the error state.
    ''' </summary>
    Public Sub InitFromQuote(ByVal ddx As MelreDorContext, ByVal q As Quote)
        q.AutoWin()
        q.completed = True
        Init(ddx)

        paytype = q.quotepaytype
        ' Without a completion date on the quote, the order date stays as today from Init.
        If q.datecompleted IsNot Nothing Then orderdate = q.datecompleted

        ' setQuote must come before customerno. Assigning customerno fires _PropertyChanged, which
        ' loads the customer's contact, rep, tax system and currency, and skips the price reset
        ' only when quoteno is set. The quote values assigned next then overwrite what the
        ' customer supplied.
        setQuote(q)

        customerno = q.custno
        currencyno = q.currencyno
        currency_roe_default = q.currency_roe_default
        repno = q.employeeno
        projectno = q.projectno
        note = q.nota
        customer_orderno = q.orderno

        customer_billing_addressno = q.customer_billing_addressno
        customer_address = q.customer_address
        customer_delivery_addressno = q.customer_delivery_addressno
        customer_delivery_address = q.customer_delivery_address

        contact_name = q.contact
        contact_email = q.contact_email
        contact_number = q.contact_number

        use_freehand_detail = q.use_freehand_detail
        freehand_detail_description = q.freehand_detail_description

        allow_abovemaxdiscount = q.allow_abovemaxdiscount
        allow_belowcost = q.allow_belowcost
        allow_belowminstgroupmarkup = q.allow_belowminstgroupmarkup

        ' Appends the quote number to the note: a note of "Urgent" with quote 123 becomes "Urgent
        ' Quote: 123".
        note = note & String.Format(" Quote: {0}", q.quoteno)


        __Check_Rules = False
        Details.Clear()
        For Each ln In q.Details
            If ln.is_won Or ln.is_grouper Then
                Dim ln2 = New Qu_Sales_Order_Detail(ddx, ln, Me)
                Details.Add(ln2)
            End If
        Next
        __Check_Rules = True
        isValid()
    End Sub

#End Region

#Region "Invoice2Quote"

    ''' <summary>
    ''' Applies defaults through Init, then takes header fields and lines from the invoice.
    ''' </summary>
    Public Sub InitFromInvoice(ByVal ddx As MelreDorContext, ByVal inv As melredor.Invoice.Inv_Invoice)
        Init(ddx)
        UpdateFromInvoice(ddx, inv)
    End Sub

    ''' <summary>
    ''' 2012-03-30
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <remarks></remarks>
    Public Sub UpdateFromInvoice(ByVal ddx As MelreDorContext, ByVal inv As melredor.Invoice.Inv_Invoice)
        ' Copies the invoice header, then matches lines through each invoice line's
        ' _temp_salesorder_detail. Matched order lines are updated, and unmatched invoice lines
        ' produce new order lines whose link is written back. A second pass deletes order lines
        ' that no invoice line links to, then isValid and Calc run.
        paytype = inv.invoicetype
        customerno = inv.custno
        repno = inv.repno
        note = inv.note
        customer_orderno = inv.orderno
        customer_billing_addressno = inv.customer_billing_addressno
        customer_address = inv.customer_address

        customer_delivery_addressno = inv.customer_delivery_addressno
        customer_delivery_address = inv.customer_delivery_address
        contact_name = inv.customer_name

        ' details; assume that they are translatable;
        __Check_Rules = False
        For Each ln In inv.Details
            Dim found = False
            For Each ln2 In Details
                ' link from stock item level; if it is found: update...
                If ln._temp_salesorder_detail IsNot Nothing AndAlso ln2 Is ln._temp_salesorder_detail Then
                    found = True
                    ln2.UpdateFromInvoiceRow(ln)
                End If
            Next
            If Not found Then
                Dim ln3 = New Qu_Sales_Order_Detail(ddx, ln, Me)
                ' Recording the link here lets the removal pass below keep the new line.
                ln._temp_salesorder_detail = ln3
                Details.Add(ln3)
            End If

        Next

        ' any quote details that have not been linked back to invoice detail lines are removed
        __Check_Rules = True
        ' Iterates over a copy because DeleteItem removes lines from Details during the loop.
        ' Rules are back on at this point, so deletions run with rule checks enabled.
        For Each ln In Details.Copy
            Dim found = False
            For Each ln2 In inv.Details
                If ln2._temp_salesorder_detail IsNot Nothing AndAlso ln Is ln2._temp_salesorder_detail Then
                    found = True
                End If
            Next
            If Not found Then
                Details.DeleteItem(ddx, ln)
            End If
        Next
        isValid()
        Calc()

    End Sub

#End Region


    ''' <summary>
    ''' ONLY USED ON INTERNAL DETAIL LINES
    ''' </summary>
    ''' <param name="stockno"></param>
    ''' <param name="unitno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addLine(ByVal stockno As Integer, ByVal unitno? As Integer, Optional ByVal rule_action As Inv_Rule_Action = Nothing) As Qu_Sales_Order_Detail
        ' Uses the context stored by Init. The rule_action argument marks lines added by an
        ' invoice rule.
        Return addLine(_ddx, stockno, unitno, rule_action)
    End Function

    ''' <summary>
    ''' ONLY USED ON INTERNAL DETAIL LINES
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="stockno"></param>
    ''' <param name="unitno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addLine(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal unitno As Integer?) As Qu_Sales_Order_Detail Implements IStockRelatedMain(Of Qu_Sales_Order_Detail).addLine
        ' The interface entry point passes no rule action, so the added line always triggers
        ' CheckRules.
        Return addLine(ddx, stockno, unitno, Nothing)
    End Function

    ''' <summary>
    ''' Setup order: rule action first, then the owning order, then Init with the stock and unit.
    ''' The line then takes the order's proforma flag, its orderer is set to its position, and Calc
    ''' runs. CheckRules is skipped for rule-created lines, so lines added by a rule action do not
    ''' run the rules again.
    ''' </summary>
    Private Function addLine(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal unitno? As Integer, Optional ByVal rule_action As Inv_Rule_Action = Nothing) As Qu_Sales_Order_Detail
        Dim ln = New Qu_Sales_Order_Detail
        ln.setInv_Rule_Action(rule_action)
        ln.setSalesorder(Me)
        ln.Init(ddx, stockno, unitno)
        ln.is_proforma_print = is_print_proforma
        Details.Add(ln)
        ln.orderer = Details.IndexOf(ln)
        Calc()
        If rule_action Is Nothing Then CheckRules()
        Return ln
    End Function

    ''' <summary>
    ''' Completed or cancelled orders are left exactly as loaded. Open orders get the context
    ''' defaults for a missing tax system or warehouse, and a stored exchange rate of 0 is treated
    ''' as missing and becomes 1.
    ''' </summary>
    Private Sub Qu_Sales_Order_AfterLoad() Handles Me.AfterLoad
        If is_complete Or is_cancelled Then Return
        If taxsystemno Is Nothing Then setTaxsystem(_ddx.DefaultTaxSystem)
        If sending_warehouseno Is Nothing Then sending_warehouseno = _ddx.DefaultWarehouseno
        If currency_roe_default = 0 Then currency_roe_default = 1
    End Sub

    ''' <summary>
    ''' Runs only when the lines are already loaded. On a cancelled order every line's packed
    ''' quantity is set to 0. If any was positive, ProcessPacking runs, and because its sums skip
    ''' cancelled orders the freed stock is listed for return from the packing warehouse.
    ''' </summary>
    Private Sub Qu_Sales_Order_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        If Not Details.IsLoaded Then Return
        If is_cancelled Then
            Dim require_reversal_of_packing = False
            For Each salesorder As Qu_Sales_Order_Detail In Details
                If salesorder.quantity_packed > 0 Then
                    require_reversal_of_packing = True
                End If
                salesorder.quantity_packed = 0
            Next
            If require_reversal_of_packing Then
                ProcessPacking(_ddx)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stamps the editing user, when one is logged in, and the current time on every modification
    ''' before save.
    ''' </summary>
    Private Sub _ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        If _ddx.ActiveUser IsNot Nothing Then
            edit_userno = _ddx.ActiveUser.empno
        End If
        edit_date = Date.Now
    End Sub

    ''' <summary>
    ''' Called from detail lines. Every call marks "details" as changed, but only quantity changes
    ''' rerun the rules and totals. Events are suspended during that work so the totals Calc writes
    ''' do not re-enter _PropertyChanged.
    ''' </summary>
    Protected Friend Overridable Sub DetailChanged(ByVal detailprop As String)
        PropertyHasChanged("details")
        If detailprop = "quantity" Then
            SuspendPropertyChangeEvent()
            CheckRules()
            Calc()
            ResumePropertyChangeEvent()
        End If
    End Sub

    ''' <summary>
    ''' Central reaction to header changes; completed orders ignore all of them. Each recognised
    ''' property is handled below. Afterwards Calc runs for every property, and a change to
    ''' total_inc also reruns the rules, with events suspended.
    ''' </summary>
    Private Sub _PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If is_complete Then Return

        If e.PropertyName = "paytype" Then
            ' Switching to cash clears the customer, matching isValid's rule that cash orders have
            ' none.
            If paytype = "C" Then
                customerno = Nothing
            End If
        End If

        ' A new customer resets the contact from the customer record. The email and cell number
        ' come from NonBillingContact, falling back to BillingEmailContact. Both address fields
        ' and address numbers are cleared, and the tax system and currency are taken from the
        ' customer when set. The currency assignment in turn fires the currencyno branch below.
        If e.PropertyName = "customerno" And customerno IsNot Nothing Then
            loadCustomer()
            contact_name = Customer.name
            contact_number = Customer.tel
            Dim billingemailcontact As melredor.Customer.Dbcontactdetail = Nothing
            billingemailcontact = AppCore.Utils.coalesce(Customer.NonBillingContact, Customer.BillingEmailContact)

            ' With neither contact present, the email is blanked while the phone keeps the
            ' customer's tel.
            If billingemailcontact Is Nothing Then
                contact_email = ""
            Else
                contact_email = billingemailcontact.emailaddress
                If Not String.IsNullOrEmpty(billingemailcontact.cellno) Then
                    contact_number = billingemailcontact.cellno
                End If
            End If

            customer_address = Nothing
            customer_billing_addressno = Nothing
            customer_delivery_address = Nothing
            customer_delivery_addressno = Nothing

            If Customer.taxsystemno IsNot Nothing Then
                taxsystemno = Customer.taxsystemno
                loadTaxsystem()
            End If

            ' The customer's rep is used only when the setting is on and the customer has a rep;
            ' in every other case the active user becomes the rep.
            If _ddx.Config.getConfigBool("invoice.default_to_customer_rep", True) Then
                If Customer.rep_empno IsNot Nothing Then
                    repno = Customer.rep_empno
                Else
                    repno = _ddx.ActiveUserNo
                End If
            Else
                repno = _ddx.ActiveUserNo
            End If

            If Customer.currencyno IsNot Nothing Then currencyno = Customer.currencyno


            ' Prices are reset only for orders not created from a quote, so quoted prices survive
            ' a customer change.
            If quoteno Is Nothing AndAlso _ddx.Config.getConfigBool("salesorder.reset_prices_on_customer_change", True) Then
                ResetPrices()
            End If


        End If

        If e.PropertyName = "orderdate" Then
            If orderdate IsNot Nothing Then
                ' Always the order date plus 7 days, independent of the follow-up setting used in
                ' Init: 1 March gives 8 March.
                followupdate = orderdate.Value.AddDays(7)
            End If
        End If

        ' Lines are loaded first, then the header flag is copied to each line that is not
        ' completely invoiced. Fully invoiced lines are forced to False whatever the header says.
        If e.PropertyName = "is_print_proforma" Then
            Details.Load(Nothing, False)
            For Each d In Details
                If Not d.CompletelyInvoiced Then
                    d.is_proforma_print = is_print_proforma
                Else
                    d.is_proforma_print = False
                End If
            Next
        End If

        ' The exchange rate is 1 for the app default currency or no currency. Otherwise
        ' GetMulExchangeRate converts from the app default to the chosen currency, and a result of
        ' 0 falls back to 1.
        If e.PropertyName = "currencyno" Then
            If currencyno IsNot Nothing Then
                If currencyno = _ddx.Config.getConfigInt("app.currency.default") Then
                    currency_roe_default = 1.0
                Else
                    currency_roe_default = melredor.Common.C_Currency.GetMulExchangeRate(_ddx, _ddx.Config.getConfigInt("app.currency.default"), currencyno)
                    If currency_roe_default = 0 Then currency_roe_default = 1.0
                End If
            Else
                currency_roe_default = 1.0
            End If
        End If


        ' Every line follows the header's sending warehouse. The packing warehouse changes only
        ' when the new sending warehouse names one; otherwise it keeps its previous value.
        If e.PropertyName = "sending_warehouseno" Then
            Details.Load(Nothing, False)
            For Each so_line In Details
                so_line.sending_warehouseno = sending_warehouseno
            Next

            If Sending_Warehouse.packing_warehouseno IsNot Nothing Then packing_warehouseno = Sending_Warehouse.packing_warehouseno
        End If


        If e.PropertyName = "total_inc" Then
            SuspendPropertyChangeEvent()
            CheckRules()
            Calc()
            ResumePropertyChangeEvent()
        Else
            Calc()
        End If

    End Sub

    ''' <summary>
    ''' Completed orders keep their prices. Lines without a stock item, and nsiitem stock items,
    ''' keep theirs as well, while every other line goes through ResetPrice(False).
    ''' </summary>
    Public Sub ResetPrices()
        If is_complete Then Return
        For Each soline In Details
            If soline.stockno IsNot Nothing Then
                If soline.Stock.nsiitem Then
                Else
                    soline.ResetPrice(False)
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Cancel/UnCancel Methode
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <remarks></remarks>
    Public Sub Cancel(ddx As MelreDorContext)
        is_cancelled = Not is_cancelled
        If is_cancelled Then
            Dim msgs As New List(Of String)
            If Not String.IsNullOrEmpty(Me.internal_note) Then msgs.Add(Me.internal_note)
            msgs.Add(String.Format("Cancelled by {0} at {1}", ddx.ActiveUser.empcode, AppCore.Utils.datetime2humanestring(Date.Now)))
            Me.Internal_note = String.Join(vbCrLf, msgs)
        End If
        ddx.Save(Me)

        For Each ln In Me.Details
            ln.UpdateReservedAndStockLevels()
        Next
    End Sub

    ''' <summary>
    ''' Acts only on completed orders. It clears the cancelled quantity of every line and reopens
    ''' the order; nothing is saved here.
    ''' </summary>
    Public Sub UnCancelRemaining()
        If Not is_complete Then
            Exit Sub
        End If
        For Each d In Details.ToList
            d.quantity_cancelled = 0
        Next
        is_complete = False
    End Sub


    ''' <summary>
    ''' Totals come from InvoiceServices. can_be_fulfilled is True only when the order has at least
    ''' one line and every line CanBeFilled; has_stock_allocated is True when any line has allocated
    ''' stock. With lines A (fillable, 2 allocated) and B (not fillable), the flags become False and
    ''' True. Totals always update, but both flags are frozen once the order is complete.
    ''' </summary>
    Public Sub Calc()
        Dim _can_be_fulfilled = True
        Dim _has_stock_allocated = False

        Details.Load(Nothing, False)

        Dim InvoiceServ = New InvoiceServices(Me)
        total_exc = InvoiceServ.totalex
        total_inc = InvoiceServ.totalinc
        vat_amount = InvoiceServ.taxtotal


        For Each d In Details
            If Not d.CanBeFilled Then _can_be_fulfilled = False
            If d.quantity_allocated > 0 Then _has_stock_allocated = True
        Next d


        If Details.IsEmpty Then _can_be_fulfilled = False

        If Not is_complete Then
            can_be_fulfilled = _can_be_fulfilled
            has_stock_allocated = _has_stock_allocated
        End If

    End Sub

    ''' <summary>
    ''' After a line is deleted, stock levels for its item are recalculated; grouper lines are
    ''' skipped.
    ''' </summary>
    Private Sub Details_ItemAfterDeleted(ByVal ddx As MelreDorContext, ByVal itm As Qu_Sales_Order_Detail) Handles Details.ItemAfterDeleted
        If itm.is_grouper Then Exit Sub
        melredor.Stock.StMasterStatic.CalcStockLevels(ddx, itm.stockno)
    End Sub


    ''' <summary>
    ''' Ignored until Init or loading has set _ddx. Deletions trigger Calc, while additions rely on
    ''' their caller, as addLine does. Add, delete and move all renumber orderer: deleting the line
    ''' at index 1 of 3 moves the former index 2 to orderer 1.
    ''' </summary>
    Private Sub Details_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles Details.ListChanged
        If _ddx Is Nothing Then Exit Sub
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Then Calc()

        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded _
                Or e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted _
                Or e.ListChangedType = System.ComponentModel.ListChangedType.ItemMoved Then
            For Each d In Details.asList
                d.orderer = Details.IndexOf(d)
            Next
        End If

    End Sub


    ''' <summary>
    ''' Runs the invoice rules only while rule checking is on and the order is open. The rule errors
    ''' are not read here; isValid reads them.
    ''' </summary>
    Public Sub CheckRules()
        If __Check_Rules And Not is_complete Then
            Dim invoiceservices = New InvoiceServices(Me)
            invoiceservices.CheckRules()
        End If

    End Sub

    ''' <summary>
    ''' Collects at most one message per column, since a later SetColumnError for the same column
    ''' replaces the earlier one. Success means no messages, and Feedback joins the messages with
    ''' newlines.
    ''' </summary>
    Public Class CheckRequiredResult
        Public PropertyErrors As New Dictionary(Of String, String)
        Public Sub SetColumnError(ByVal colname As String, ByVal message As String)
            PropertyErrors(colname) = message
        End Sub
        Public ReadOnly Property Success() As Boolean
            Get
                Return propertyErrors.Count = 0
            End Get
        End Property
        Public ReadOnly Property Feedback() As String
            Get
                Return String.Join(Environment.NewLine, propertyerrors.Values)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Each check applies only when its configuration setting is on. All failures are collected
    ''' rather than stopping at the first.
    ''' </summary>
    Public Function CheckRequired() As CheckRequiredResult
        Dim result As New CheckRequiredResult

        If _ddx.Config.getConfigBool("salesorder.ETA.required", True) Then
            If Not estimated_time_arrival.HasValue Then
                result.SetColumnError("estimated_time_arrival", "ETA Required")
            End If
        End If

        If _ddx.Config.getConfigBool("salesorder.customer_orderno.required", True) Then
            If String.IsNullOrEmpty(customer_orderno) Then
                result.SetColumnError("customer_orderno", "Customer Orderno Required")
            End If
        End If


        Return result
    End Function


    ''' <summary>
    ''' Clears old errors, then treats completed or cancelled orders as valid. The checks run in
    ''' this order and stop at the first failure: rules, account-customer checks, the cash-customer
    ''' check, tax system, warehouse, required fields, at least one line, then each line.
    ''' </summary>
    Public Function isValid() As Boolean

        ClearErrors()
        If is_complete Or is_cancelled Then Return True
        Dim valid = True

        '
        ' Check rules
        '
        If __Check_Rules Then
            Dim invoiceservices = New InvoiceServices(Me)
            invoiceservices.CheckRules()
            ' Returns inside the loop, so only the first rule error is reported.
            For Each rulerror In invoiceservices.RulesErrors
                _error = rulerror
                Return False
            Next
        End If

        If paytype = "A" Then
            If customerno Is Nothing Then
                _error = "Must Select Customer"
                Return False
            End If

            loadCustomer()
            If Customer.is_suspended Then
                _error = "Customer's Account Suspended"
                Return False
            End If


            ' Order-number uniqueness is checked only when the setting is on, a number is entered
            ' and the customer number is non-zero. The lookup receives this order's salesorderno
            ' along with the customer and order number.
            If _ddx.Config.getConfigBool("customer.order_number.unique", True) Then
                If Not String.IsNullOrEmpty(customer_orderno) Then
                    If customerno <> 0 Then
                        Dim result = MelreDor.Customer.DbMasterExtended.OrderNumberHasBeenUsed(_ddx, customerno, customer_orderno, Nothing, salesorderno)
                        If result.HasBeenUsed Then
                            _error = result.GetInUseMessage()
                            Return False
                        End If
                    End If
                End If
            End If

            ' Fails when the remaining credit goes negative, unless a bypass was approved. Only a
            ' column error is set here; _error is left empty.
            If _ddx.Config.getConfigBool("salesorder.check_customer_creditlimit", True) Then
                If Not creditlimit_bypass_approved Then
                    If CustomerCreditAvailable < 0 Then
                        SetColumnError("customerno", "Customer does not have enough credit")
                        Return False
                    End If
                End If
            End If

        End If

        If paytype = "C" Then
            If customerno IsNot Nothing Then
                _error = "Cash Type Can't Have Customer"
                Return False
            End If
        End If
        If taxsystemno Is Nothing Then
            _error = "Tax System Empty"
            SetColumnError("taxsystemno", "Tax System Empty")
            Return False
        End If

        If sending_warehouseno Is Nothing Then
            _error = "Warehouse Required"
            SetColumnError("sending_warehouseno", "Warehouse Required")
            Return False
        End If

        Dim CheckReq = CheckRequired()
        If Not CheckReq.Success Then
            For Each kvp In CheckReq.PropertyErrors
                SetColumnError(kvp.Key, kvp.Value)
            Next
            Return False
        End If

        If Details.Count = 0 Then
            _error = "No Items"
            Return False
        End If

        For Each line As Qu_Sales_Order_Detail In Details
            If Not line.isValid() Then
                _error = "{0}:{1}".format(line.lookupcode, line.Error)
                Return False
            End If
        Next
        Return valid
    End Function

    ''' <summary>
    ''' Without a customer this returns total_inc. Otherwise the customer's available credit, from
    ''' CalcCreditAvailable(salesorderno), is cached per customer number, and the current total_inc
    ''' is subtracted on each read. Credit 1000 with a total of 1200 gives -200, which fails
    ''' isValid.
    ''' </summary>
    ReadOnly Property CustomerCreditAvailable() As Decimal
        Get
            If customerno Is Nothing Then
                Return total_inc
            End If
            If _creditav_cache Is Nothing OrElse customerno <> _creditav_cache_custno Then
                loadCustomer()
                _creditav_cache = Customer.CalcCreditAvailable(salesorderno)
                _creditav_cache_custno = Customer.custno
            End If
            Return _creditav_cache - total_inc
        End Get
    End Property
    ''' <summary>
    ''' The cache is refreshed only when customerno differs from the cached customer number, so
    ''' later changes to the customer's balance are not seen by this object.
    ''' </summary>
    Dim _creditav_cache? As Decimal = Nothing
    Dim _creditav_cache_custno As Integer = Nothing

    ''' <summary>
    ''' Checks only what packing needs: a sending warehouse and each line's isValidPacking. Rules
    ''' and customer checks are not run.
    ''' </summary>
    Public Function IsValidPacking() As Boolean
        ClearErrors()

        If sending_warehouseno Is Nothing Then
            _error = "Warehouse Required"
            SetColumnError("sending_warehouseno", "Warehouse Required")
            Return False
        End If

        For Each line As Qu_Sales_Order_Detail In Details
            If Not line.isValidPacking() Then
                _error = "{0}:{1}".format(line.lookupcode, line.Error)
                Return False
            End If
        Next
        Return True
    End Function

    Public Shadows Function ImageCount() As Integer
        ' Counting with a Nothing tag passes no tag filter to the helper.
        Return ImageCountTag(Nothing)
    End Function

    Public Shadows Function ImageCountTag(tag As String) As Integer
        Return DDimageSupport.ImageCountTag(Me, tag)
    End Function

    Public Shadows Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
        ' The images are loaded before the helper converts them.
        Images.Load(Nothing, False)
        Return DDimageSupport.getDocImagesHelper(Of Qu_Sales_Order_Image)(Images)
    End Function

    Public Shadows Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
        ' The helper gets the context, the incoming document images, this order's Images list and
        ' the order itself.
        DDimageSupport.saveDocImagesHelper(Of Qu_Sales_Order_Image, Qu_Sales_Order)(_ddx, dimgs, Images, Me)
    End Sub

    ''' <summary>
    ''' Builds an image row tied to the given document image and this order. It is not added to
    ''' Images here.
    ''' </summary>
    Public Shadows Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim newimg As New Qu_Sales_Order_Image
        newimg._ddx = _ddx
        newimg.setDocimg(img)
        newimg.setSalesorder(Me)
        Return newimg
    End Function

    ''' <summary>
    ''' Packing warehouse: the order's packing_warehouseno when set, otherwise the configured one; a
    ''' result of 0 throws. After IsValidPacking, everything runs in one save transaction. For each
    ''' physical stock item or lot, the packed quantity across all open orders at that warehouse is
    ''' compared with the stock on hand there. Shortfalls are transferred in from the line's sending
    ''' warehouse and surpluses are sent back.
    ''' </summary>
    Public Sub ProcessPacking(ddx As MelreDorContext)
        Dim warehouseno = ddx.Config.getConfigInt("salesorder.packing.warehouse")
        Dim warehouse_requested As Integer? = warehouseno
        If packing_warehouseno IsNot Nothing Then
            warehouse_requested = packing_warehouseno
        End If
        If warehouse_requested = 0 Then
            Throw New InvalidBizException("Packing Warehouse Required in Sales Order Settings")
        End If
        If Not IsValidPacking() Then
            Throw New InvalidBizException(Me.Error)
        End If

        Dim ToReceive As New WarehouseStockLotGrouping
        Dim ToBeReturned As New WarehouseStockLotGrouping


        Try
            ddx.BeginSave()

            ' Orders that have no packing warehouse are filled with the configured warehouse, not
            ' the requested one.
            ddx.runSQL("UPDATE qu_sales_order SET packing_warehouseno = @warehouseno WHERE packing_warehouseno is null", New With {.warehouseno = warehouseno})
            ' From here on, warehouseno means the warehouse actually used for this order.
            warehouseno = warehouse_requested.Value
            packing_warehouseno = warehouseno
            ' The order and its lines are saved first so the SQL sums below include this order's
            ' current packed quantities.
            ddx.Save(Me)
            Details.Save(ddx)

            For Each sod In Details
                Dim value = sod.stockno
                If value Is Nothing Then Continue For
                Dim stitm = ddx.Load(Of melredor.Stock.Stmaster)(sod.stockno)
                ' Items without physical stock, and lines without a stock item, create no
                ' movements.
                If Not stitm.IsStockPhysical Then Continue For

                If stitm.is_lot_tracking Then
                    ' A lot-tracked line with no lots, or with any invalid lot, aborts the whole
                    ' transaction.
                    If sod.Lots.Count = 0 Then
                        Throw New InvalidBizException("Lots Missing")
                    End If
                    Dim a As Decimal = 0
                    For Each lot In sod.Lots
                        If Not lot.IsValid Then
                            Throw New InvalidBizException(lot.Error)
                        End If
                        Dim level = melredor.Stock.Stock_Lot_Warehouse_Level.GetStock_Lot_Warehouse_Level(ddx, lot.lotno, warehouseno)
                        ' get packed
                        Dim b As Decimal = ddx.getSQLvalue("SELECT
  sum(QU_SALES_ORDER_DETAIL.QUANTITY_PACKED) as packed
FROM
  QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  inner join Qu_Sales_Order_Lot ON Qu_Sales_Order_Lot.salesorderdetailno = QU_SALES_ORDER_DETAIL.salesorderdetailno
WHERE IS_COMPLETE=0 AND IS_CANCELLED=0 AND STOCKNO=@stockno AND Qu_Sales_Order_Lot.lotno=@lotno AND packing_warehouseno=@warehouseno", New With {.stockno = sod.stockno, .lotno = lot.lotno, .warehouseno = warehouseno})
                        ' Demand minus stock on hand for this lot: 10 packed against 6 on hand
                        ' gives 4 to receive; 3 packed against 5 on hand gives 2 to return; equal
                        ' figures need no movement.
                        a = b - level.quantity_on_hand
                        If a > 0 Then
                            ' SetQty overwrites rather than adds. Another line for the same item,
                            ' lot and sending warehouse computes the same total, so the entry
                            ' keeps that figure.
                            ToReceive.SetQty(sod.sending_warehouseno, sod.stockno, lot.lotno, a)
                        ElseIf a = 0 Then
                        Else
                            ToBeReturned.SetQty(sod.sending_warehouseno, sod.stockno, lot.lotno, Math.Abs(a))
                        End If
                    Next

                Else
                    Dim level = stitm.getWarehouseLevel(warehouseno)
                    Dim quantity_packed As Decimal = ddx.getSQLvalue("SELECT
                          sum(QU_SALES_ORDER_DETAIL.QUANTITY_PACKED) as packed
                        FROM
                          QU_SALES_ORDER_DETAIL
                          INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
                        WHERE IS_COMPLETE=0 AND IS_CANCELLED=0 AND STOCKNO=@stockno AND packing_warehouseno=@warehouseno", New With {.stockno = sod.stockno, .warehouseno = warehouseno})
                    ' The same comparison without lots, using the stock item's level at the
                    ' packing warehouse.
                    Dim reqprod = quantity_packed - level.quantity_on_hand
                    If reqprod > 0 Then
                        ToReceive.SetQty(sod.sending_warehouseno, sod.stockno, Nothing, reqprod)
                    ElseIf reqprod = 0 Then
                    Else
                        ToBeReturned.SetQty(sod.sending_warehouseno, sod.stockno, Nothing, Math.Abs(reqprod))
                    End If
                End If


            Next

            ' One transfer order per sending warehouse moves the shortfall into the packing
            ' warehouse without a transit warehouse.
            For Each warehousen In ToReceive.Warehousenos
                Dim po As New melredor.Stock.Stock_Wh_Transfer_Order
                po.Init(ddx)
                po.description = String.Format("Sales Order #{0} Packed", salesorderno)
                po.sending_warehouseno = warehousen
                po.receiving_warehouseno = warehouseno
                po.OmitTransitOK = True
                po.transit_warehouseno = Nothing
                For Each pline In ToReceive.EntriesForWarehouse(warehousen)
                    Dim pline2 = po.addLine(pline.StockNo)
                    pline2.lotno = pline.LotNo
                    ' For lot entries the line also takes the lot's reference.
                    If pline2.lotno IsNot Nothing Then
                        pline2.loadLot()
                        pline2.lot_reference = pline2.Lot.lot_reference
                    End If

                    pline2.quantity_sent = pline.Qty
                Next

                ' Sending and receiving at once makes the stock available at the packing warehouse
                ' within this transaction.
                po.Send(ddx)
                po.Receive(ddx)
            Next

            ' Returns run the opposite way: one transfer per original sending warehouse, out of
            ' the packing warehouse.
            For Each warehousen In ToBeReturned.Warehousenos
                Dim po As New melredor.Stock.Stock_Wh_Transfer_Order
                po.Init(ddx)
                po.description = String.Format("Sales Order #{0} Unpacked", salesorderno)
                po.sending_warehouseno = warehouseno
                po.receiving_warehouseno = warehousen
                po.OmitTransitOK = True
                po.transit_warehouseno = Nothing
                For Each pline In ToBeReturned.EntriesForWarehouse(warehousen)
                    Dim pline2 = po.addLine(pline.StockNo)
                    pline2.lotno = pline.LotNo
                    If pline2.lotno IsNot Nothing Then
                        pline2.loadLot()
                        pline2.lot_reference = pline2.Lot.lot_reference
                    End If

                    pline2.quantity_sent = pline.Qty
                Next

                po.Send(ddx)
                po.Receive(ddx)
            Next


            ddx.EndSave()
        Catch ex As Exception
            ' Any failure rolls back every save and transfer above, then rethrows the original
            ' exception with its stack trace kept.
            ddx.RollbackTransaction()
            AppCore.Utils.PreserveStackTrace(ex)
            Throw
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' One planned transfer quantity for a warehouse, stock item and optional lot.
    ''' </summary>
    Private Class WarehouseStockLotGroupingEntry
        Public LotNo As Integer?
        Public Qty As Decimal
        Public StockNo As Integer
        Public Warehouseno As Integer
    End Class

    ''' <summary>
    ''' Planned movements with at most one entry per warehouse, stock item and lot, as kept by
    ''' SetQty.
    ''' </summary>
    Private Class WarehouseStockLotGrouping
        Private _list As New List(Of WarehouseStockLotGroupingEntry)
        ''' <summary>
        ''' The distinct warehouse numbers among the entries; each one yields a single transfer
        ''' order.
        ''' </summary>
        Public ReadOnly Property Warehousenos() As List(Of Integer)
            Get
                Dim res As New HashSet(Of Integer)
                For Each e In _list
                    res.Add(e.Warehouseno)
                Next
                Return res.ToList
            End Get
        End Property

        Public Function EntriesForWarehouse(ByVal reqwarehouseno As Integer) As List(Of WarehouseStockLotGroupingEntry)
            Dim result As New List(Of WarehouseStockLotGroupingEntry)
            For Each e In _list
                If e.Warehouseno = reqwarehouseno Then result.Add(e)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Nullable Equals makes two missing lot numbers match, so non-lot items share one entry
        ''' per warehouse and stock item. A match takes the new quantity; otherwise a new entry is
        ''' appended.
        ''' </summary>
        Public Sub SetQty(ByVal warehouseno As Integer, ByVal stockno As Integer, ByVal lotno As Integer?, ByVal qty As Decimal)
            For Each e In _list
                If e.Warehouseno = warehouseno And e.StockNo = stockno And e.LotNo.Equals(lotno) Then
                    e.Qty = qty
                    Return
                End If
            Next
            Dim newe = New WarehouseStockLotGroupingEntry
            newe.Warehouseno = warehouseno
            newe.StockNo = stockno
            newe.LotNo = lotno
            newe.Qty = qty
            _list.Add(newe)
        End Sub

    End Class

    ''' <summary>
    ''' Sets each saved line's invoiced quantity to the sum of its invoice detail rows. Lines with
    ''' number 0 are skipped, and a line with no invoice rows gets 0 because the SQL sum is null.
    ''' Nothing is saved or recalculated here.
    ''' </summary>
    Public Sub RecalcInvoiced(ByVal ddx As MelreDorContext)
        For Each line In Details
            If line Is Nothing Then Continue For
            If line.salesorderdetailno = 0 Then Continue For
            Dim qtyinvoiced = ddx.getSQLvalueDecimal("select sum(QUANTITY) from INV_INVOICE_DETAIL where SALESORDERDETAILNO =@detailno", New With {.detailno = line.salesorderdetailno})
            If qtyinvoiced IsNot Nothing Then
                line.quantity_invoiced = qtyinvoiced
            Else
                line.quantity_invoiced = 0
            End If
        Next
    End Sub


    ''' <summary>
    ''' Only files whose SIE type is "invoice" can be imported; any other type throws with that type
    ''' in the message.
    ''' </summary>
    Shared Function FromSIE(ByVal ddx As MelreDorContext, fn As String) As Qu_Sales_Order
        Dim jtype = Utils.GetSIEType(fn)

        If jtype = "invoice" Then
            Return FromInvoiceSIE(ddx, fn)
        End If

        Throw New InvalidBizException(String.Format("Do not know how to import file ('{0}')", jtype))

    End Function

    ''' <summary>
    ''' Builds an unsaved order from an exported invoice JSON file. invoiceno is dropped before
    ''' loading, and __type must read "invoice" after preparation. A missing customer code is an
    ''' error only for account orders. Each line needs a resolvable stock code and unit name, and a
    ''' line with an empty stock code becomes a heading.
    ''' </summary>
    Shared Function FromInvoiceSIE(ByVal ddx As MelreDorContext, ByVal fn As String) As Qu_Sales_Order

        Dim so As New Qu_Sales_Order
        so.Init(ddx)

        Dim sr = IO.File.OpenText(fn)
        Dim jsonstring = sr.ReadToEnd()
        sr.Close()

        Dim dict = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(jsonstring)
        dict.Remove("invoiceno")
        dict = _SanitizeDictionary(dict)

        dict = so._PrepareExternalDictionary(dict)

        If dict("__type") <> "invoice" Then
            Throw New InvalidBizException("Not An Exported Invoice")
        End If

        ' After the first parse, the nested details array is still a JSON token. Its ToString text
        ' is parsed again into a list of dictionaries.
        dict("details") = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(dict("details").ToString)

        ' Loading mode stays on from here until Calc at the end.
        so.__LoadingMode = True
        so._FromDictionary(dict)

        If dict.ContainsKey("custcode") Then
            Dim custcode As String = dict("custcode")
            If Not String.IsNullOrEmpty(custcode) Then
                Dim cust = melredor.Customer.Dbmaster.forDbCode(ddx, custcode)
                If cust IsNot Nothing Then
                    so.setCustomer(cust)
                Else
                    If so.paytype = "A" Then
                        Throw New DatabaseNotFoundException(String.Format("Customer with code '{0}' not found!", custcode))
                    End If
                End If
            End If
        End If

        For Each line As Dictionary(Of String, Object) In dict("details")
            line = Qu_Sales_Order_Detail._SanitizeDictionary(line)
            Dim qsod As New Qu_Sales_Order_Detail()
            qsod.setSalesorder(so)
            qsod.Init(ddx)


            If String.IsNullOrEmpty(line("stcode")) Then
                qsod.is_grouper = True
            Else
                ' Unknown stock codes and unit names throw DatabaseNotFoundException, which aborts
                ' the whole import.
                qsod.stockno = MelreDor.Stock.Stmaster.StocknoNoforStCode(ddx, line("stcode"))
                If qsod.stockno Is Nothing Then
                    Throw New DatabaseNotFoundException(String.Format("Stock Item with stcode '{0}' not found!", (line("stcode"))))
                End If
                qsod.stock_unitno = MelreDor.Stock.Stock_Unit_Price.UnitNoforName(ddx, qsod.stockno, line("unit_name"))
                If qsod.stock_unitno Is Nothing Then
                    Throw New DatabaseNotFoundException(String.Format("Stock Item Unit with name '{0}' not found!", (line("unit_name"))))
                End If

            End If


            line = qsod._PrepareExternalDictionary(line)
            qsod.__LoadingMode = True
            qsod._FromDictionary(line)
            qsod.__LoadingMode = False

            qsod.setSalesorder(so)
            qsod.Calc()
            so.Details.Add(qsod)
        Next


        ' The source file name is recorded in the note: a note of "X" from file "a.json" becomes
        ' "X", a line break, then "From: a.json".
        If String.IsNullOrEmpty(so.note) Then
            so.note = "From: " & My.Computer.FileSystem.GetName(fn)
        Else
            so.note &= vbCrLf & "From: " & My.Computer.FileSystem.GetName(fn)
        End If

        so.__LoadingMode = False
        so.Calc()
        Return so
    End Function

    ''' <summary>
    ''' Returns "-" without a context. Otherwise it uses the order's own currency, or the context
    ''' default when none is set.
    ''' </summary>
    ReadOnly Property CurrencyName As String
        Get
            If _ddx Is Nothing Then Return "-"
            If currencyno IsNot Nothing Then
                loadCurrency(False, False)
                Return Currency.description
            End If
            Return _ddx.DefaultCurrency.description
        End Get
    End Property

    ReadOnly Property CurrencyCode As String
        Get
            If _ddx Is Nothing Then Return "-"
            If currencyno IsNot Nothing Then
                loadCurrency(False, False)
                Return Currency.iso_currency_code
            End If
            Return _ddx.DefaultCurrency.iso_currency_code

        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no signature and "ERR" when the stored signature cannot be
    ''' read.
    ''' </summary>
    ReadOnly Property Signature_SignedBy As String
        Get
            If String.IsNullOrEmpty(signature_data) Then Return Nothing
            Dim result As String
            Try
                Dim sig = App.Signature.FromStorageString(signature_data)
                result = sig.signedby
            Catch ex As Exception
                result = "ERR"
            End Try
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing from a Date property yields Date.MinValue, both when there is no signature
    ''' and when it cannot be read.
    ''' </summary>
    ReadOnly Property Signature_Date As Date
        Get
            If String.IsNullOrEmpty(signature_data) Then Return Nothing
            Dim result As Date
            Try
                Dim sig = App.Signature.FromStorageString(signature_data)
                result = sig.signeddatetime
            Catch ex As Exception
                result = Nothing
            End Try
            Return result
        End Get
    End Property

    Public Function TransportID() As String Implements ITransportable.TransportID
        ' The sales order number is returned as a string.
        Return salesorderno
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Always returns Nothing, so a sales order is never matched to a local record by transport
        ' id.
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds to the base dictionary the order id, the customer's id and full dictionary when a
    ''' customer is set, and every line under "[orderlines]".
    ''' </summary>
    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim d As Dictionary(Of String, Object) = DDbase.TransportDictionary(Of Qu_Sales_Order)(Me)
        d("[salesorder.id]") = TransportID()
        If customerno IsNot Nothing Then
            d("[customer.id]") = Customer.TransportID()
            d("[customer]") = Customer.GetTransportableDictionary()
        End If
        Dim l As New List(Of Dictionary(Of String, Object))
        For Each sod As Qu_Sales_Order_Detail In details
            l.Add(sod.GetTransportableDictionary)
        Next
        d("[orderlines]") = l
        Return d
    End Function

    ''' <summary>
    ''' Events are suspended so the assignments below do not trigger customer loading or price
    ''' resets. Init supplies defaults, which the base loader then overwrites. A customer is matched
    ''' by transport id, or else created from "[customer]" and saved. Lines are appended, and the
    ''' order always ends up neither cancelled nor complete.
    ''' </summary>
    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        SuspendPropertyChangeEvent()
        Init(_ddx)
        DDbase.BaseLoadFromTransportableDictionary(Of Qu_Sales_Order)(Me, d)

        If d.ContainsKey("[customer.id]") Then
            customerno = New melredor.Customer.Dbmaster().GetLocalIDByTransportID(_ddx, d("[customer.id]"))
            If customerno Is Nothing Then
                Dim cust = New melredor.Customer.Dbmaster
                cust._ddx = _ddx
                cust.LoadFromTransportableDictionary(d("[customer]"))
                _ddx.Save(cust)
                setCustomer(cust)
            End If
        End If

        ' An "[original.id]" entry is appended as a new line under the existing internal note.
        If d.ContainsKey("[original.id]") Then
            Dim lns = New List(Of String)
            If Not String.IsNullOrWhiteSpace(Internal_note) Then lns.Add(Internal_note)
            lns.Add(String.Format("Original Sales Orderno {0}", d("[original.id]")))
            internal_note = String.Join(vbCrLf, lns.ToArray)
        End If

        For Each dd As Dictionary(Of String, Object) In d("[orderlines]")
            Dim sod = New Qu_Sales_Order_Detail
            sod.Init(_ddx)
            sod.LoadFromTransportableDictionary(dd)
            details.Add(sod)
        Next
        is_cancelled = False
        is_complete = False
        ResumePropertyChangeEvent()
    End Sub


    ''' <summary>
    ''' For a total of 1000 with a paid deposit of 250, this gives 750.
    ''' </summary>
    ReadOnly Property TotalLessDeposit As Decimal
        Get
            Return total_inc - deposit_amount_paid
        End Get
    End Property


    ''' <summary>
    ''' Only empty address texts are filled. Billing comes from the chosen address, then the
    ''' customer's billing address. Delivery comes from the chosen delivery address, then the
    ''' customer's, then a copy of the billing text, which may itself have been filled just above.
    ''' </summary>
    Public Sub AutoFillAddressForReport()
        If Me.customerno Is Nothing Then Exit Sub
        If String.IsNullOrEmpty(customer_address) Then
            If customer_billing_addressno IsNot Nothing Then
                customer_address = Me.Customer_Billing_Address.asString()
            ElseIf Me.Customer.BillingAddress IsNot Nothing Then
                customer_address = Me.Customer.BillingAddress.asString()
            End If
        End If
        If String.IsNullOrEmpty(customer_delivery_address) Then
            If customer_delivery_addressno IsNot Nothing Then
                customer_delivery_address = Me.Customer_Delivery_Address_Object.asString()
            ElseIf Me.Customer.DeliveryAddress IsNot Nothing Then
                customer_delivery_address = Me.Customer.DeliveryAddress.asString()
            Else
                customer_delivery_address = customer_address
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False for cancelled or completed orders and changes nothing. Otherwise it asks every
    ''' loaded line to AutoAllocate and returns True whatever the lines achieve.
    ''' </summary>
    Public Function AutoAllocate() As Boolean
        If is_cancelled Or is_complete Then Return False
        Details.Load(Nothing, False)
        For Each sol In Details
            sol.AutoAllocate()
        Next
        Return True

    End Function


    ''' <summary>
    ''' The open-order filter substituted for {SQLActive} in both customer queries below.
    ''' </summary>
    Public Shared ReadOnly Property SQLActive As String
        Get
            Return "is_cancelled = 0 AND is_complete = 0"
        End Get
    End Property

    ''' <summary>
    ''' For each open order of the customer, the invoiced value is each line's per-unit total (line
    ''' total over quantity less cancelled, or 0 when none remains) times the invoiced quantity. The
    ''' deposit left per order is the deposit less that invoiced value, never below 0. These are
    ''' summed over every order except salesorderno: a deposit of 500 with 300 invoiced gives 200.
    ''' </summary>
    Public Shared Function DepositsHeldOtherSalesOrders(ddx As MelreDorContext, custno As Int64?, salesorderno As Int64?) As Decimal

        Dim sql = "
SELECT QU_SALES_ORDER.SALESORDERNO,minvalue(total_inc,DEPOSIT_AMOUNT_PAID) as DEPOSIT_AMOUNT_PAID,
coalesce(sum(
iif((quantity-QUANTITY_CANCELLED) = 0,0,LINETOTAL_INC/cast((quantity-QUANTITY_CANCELLED) as double precision) ) * QUANTITY_INVOICED
),0) as invoiced_amount
from QU_SALES_ORDER
left join QU_SALES_ORDER_DETAIL on (QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
WHERE {SQLActive} AND CUSTOMERNO = @custno
group by QU_SALES_ORDER.SALESORDERNO,DEPOSIT_AMOUNT_PAID,total_inc   
                      "
        sql = sql.Replace("{SQLActive}", SQLActive)
        Dim res = ddx.getSQLvalues(sql, New With {.custno = custno})
        ' Nothing for a Decimal starts the sum at 0.
        Dim result As Decimal = Nothing
        For Each row In res
            Dim rowsalesorderno = CType(row("salesorderno"), Int64)
            Dim deposit_amount_paid As Decimal = AppCore.Utils.coalesceDecimal(row("deposit_amount_paid"), 0)
            Dim invoicedsofar As Decimal = AppCore.Utils.coalesceDecimal(row("invoiced_amount"), 0)
            ' A missing salesorderno means every open order of the customer is counted.
            If salesorderno Is Nothing OrElse rowsalesorderno <> salesorderno Then
                result += Math.Max(deposit_amount_paid - invoicedsofar, 0)
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Uses the same per-line invoiced value, but sums total_inc less invoiced per order, never
    ''' below 0: a total of 800 with 300 invoiced adds 500, and an order invoiced beyond its total
    ''' adds 0.
    ''' </summary>
    Public Shared Function TotalAmountOtherSalesOrders(ddx As MelreDorContext, custno As Int64?, salesorderno As Int64?) As Decimal

        Dim sql = "
SELECT 
            QU_SALES_ORDER.SALESORDERNO,
            total_inc,
coalesce(sum(
iif((quantity-QUANTITY_CANCELLED) = 0,0,LINETOTAL_INC/cast((quantity-QUANTITY_CANCELLED) as double precision) ) * QUANTITY_INVOICED
),0) as invoiced_amount
from QU_SALES_ORDER
left join QU_SALES_ORDER_DETAIL on (QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
WHERE {SQLActive} AND CUSTOMERNO = @custno
group by QU_SALES_ORDER.SALESORDERNO,total_inc   
                      "
        sql = sql.Replace("{SQLActive}", SQLActive)
        Dim res = ddx.getSQLvalues(sql, New With {.custno = custno})
        Dim result As Decimal = Nothing
        For Each row In res
            Dim rowsalesorderno = CType(row("salesorderno"), Int64)
            Dim total_inc As Decimal = AppCore.Utils.coalesceDecimal(row("total_inc"), 0)
            Dim invoicedsofar As Decimal = AppCore.Utils.coalesceDecimal(row("invoiced_amount"), 0)
            If salesorderno Is Nothing OrElse rowsalesorderno <> salesorderno Then
                result += Math.Max(total_inc - invoicedsofar, 0)
            End If
        Next
        Return result
    End Function

End Class
End Namespace
