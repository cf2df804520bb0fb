' Models an invoice on top of its generated base class. It fills itself from a quote, sales order,
' job card, recurring invoice, goods-received note, another invoice, an exported file or single
' stock lines, and keeps totals and tender figures current by running Calc from its
' PropertyChanged handler. isValid judges whether the invoice is ready. Process validates, runs
' _Process in one save to write stock, general ledger, customer and till rows and close linked
' documents, then adjusts stock levels with deadlock retries. The members share _ddx, Details, a
' per-customer cache and double-underscore switch flags. Init must run first, because it sets the
' context and creates Hooks.
Imports melredor.DD.Invoice
Imports melredor.Common

Namespace Invoice
''' <summary>
''' Each assignment to an inherited column raises PropertyChanged, and this class handles that event
''' to recalculate. Bulk loads therefore either rely on a later Calc or suspend events. Once auditno
''' is set, the handler, Calc and the rule checks all leave the invoice untouched.
''' </summary>
Public Class Inv_Invoice
    Inherits DD.Invoice.Inv_Invoice
    Implements ITransportable
    Implements ITransportableDictionary
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    ''' <summary>
    ''' Should CreditLimit be checked
    ''' </summary>
    ''' <remarks></remarks>
    Public __Check_CreditLimit As Boolean = True
    ''' <summary>
    ''' Cleared when lines come from a job card, by InitFromJobcard and by AddFrom(jobcard). Every
    ''' other path keeps the default True.
    ''' </summary>
    Public __Check_StockAvail As Boolean = True
    ''' <summary>
    ''' When True, Calc neither rounds due down nor derives rounding from it. It keeps the stored
    ''' rounding and sets due to due_e minus that rounding, with property events suspended for the
    ''' assignment.
    ''' </summary>
    Public __CustomRounding As Boolean = False
    ''' <summary>
    ''' Gates the InvoiceServices rule run in CheckRules and isValid. Every InitFrom method except
    ''' the job card one sets it False before Init, and InitFromJobcard sets it False right after.
    ''' Lines copied from another document are therefore not reworked by rules. Init itself never
    ''' touches this flag.
    ''' </summary>
    Public __Check_Rules As Boolean = True

    ''' <summary>
    ''' Init fills this from the invoice.line.allow_below_cost setting. The quote, sales order and
    ''' job card paths then overwrite it with the source document's own permission.
    ''' </summary>
    Public __AllowBelowCost As Boolean = False
    ''' <summary>
    ''' Copied from the sales order's and job card's own approval for discounts above the group
    ''' maximum.
    ''' </summary>
    Public __AllowAboveMaxGroupDiscount As Boolean = False
    ''' <summary>
    ''' When True, isValid skips the on-account percentage limit for type A invoices.
    ''' </summary>
    Public __AllowAboveMaxOnAccountPercent As Boolean = False

    ''' <summary>
    ''' Init takes this from the context's config. The quote, sales order and job card paths replace
    ''' it with the source document's allowance.
    ''' </summary>
    Public __AllowBelowStockGroupMinMarkup As Boolean = False
    ''' <summary>
    ''' When False, Process returns right after the posting save commits. The per-line stock level
    ''' updates, the StockChangedHandler run and the cache clearing after them do not happen.
    ''' </summary>
    Public __UpdateStockLevelsAfterProcess As Boolean = True

    ''' <summary>
    ''' Set False by the custno handler when the chosen customer has a verification password.
    ''' isValid then rejects a type A invoice until something sets it back to True. Clearing the
    ''' customer and InitFromRecurringInvoice both set it True.
    ''' </summary>
    Public __CustomerVerified As Boolean = True

    ''' <summary>
    ''' Holds computed values by string key. CustomerBalance stores one entry per customer number
    ''' here, and Process clears the whole dictionary after stock levels are updated.
    ''' </summary>
    Private _cache As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Lines keyed on INVOICENO. Details_ListChanged rewrites the orderer column named here to each
    ''' line's list index after adds, deletes and moves, so list position is the stored order.
    ''' </summary>
    Public WithEvents Details As New MelreDorDetailBindingList(Of Inv_Invoice, Inv_Invoice_Detail)("INVOICENO", Me, "orderer")
    ''' <summary>
    ''' Attached document images. getDocImages loads them and saveDocImages saves them.
    ''' </summary>
    Public WithEvents Images As New MelreDorDetailBindingList(Of Inv_Invoice, Inv_Invoice_Image)("INVOICENO", Me, Nothing)

    Public Delegate Sub ItemAddedOrChangedEventHandler(ByVal itm As Inv_Invoice_Detail)
    ''' <summary>
    ''' Raised by addLine after a stock line is added, and by DetailChanged whenever a line reports
    ''' a change.
    ''' </summary>
    Public Event ItemAddedOrChanged As ItemAddedOrChangedEventHandler


    ''' <summary>
    ''' Stays Nothing until Init creates the list. isValid, Process and Cancel check for Nothing,
    ''' but AddHook does not, so hooks can only be added after Init.
    ''' </summary>
    Public Hooks As List(Of InvoiceHook) = Nothing
    ''' <summary>
    ''' Registers a hook. Its IsValid vetoes validation, its InvoiceProcess runs inside the posting
    ''' save after _Process, and its Cancel runs from Cancel.
    ''' </summary>
    Public Sub AddHook(ByVal h As InvoiceHook)
        Hooks.Add(h)
    End Sub

    ''' <summary>
    ''' Sets every default a new invoice needs from the context and its config. Each assignment
    ''' passes through the PropertyChanged handler; for example, setting currencyno computes the
    ''' exchange rate and reprices lines. The InitFrom methods call this before copying source
    ''' values, so their values win.
    ''' </summary>
    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx
        Hooks = New List(Of InvoiceHook)

        ' Prepares the line list for a new invoice before the field assignments below trigger the
        ' handler's Calc, which reads Details.
        Details.NewMaster()

        setTaxsystem(ddx.DefaultTaxSystem)
        ' The till comes from the active user or machine. isValid rejects a till number of zero.
        tillno = Inv_Tillno.GetTillNoForActiveUserOrMachine(ddx)
        setBranch(ddx.DefaultBranch)
        invoicedate = Date.Now
        transactiondate = Date.Now
        ' New invoices start as type C. Choosing that type clears the customer, and Calc rounds it
        ' down unless custom rounding is on.
        invoicetype = "C"
        usereditno = ddx.ActiveUserNo
        sending_warehouseno = ddx.DefaultWarehouseno
        ' Due date starts as today. Choosing a customer or changing invoicedate recomputes it
        ' through the handler.
        due_date = Date.Today

        'set values
        is_paid = True


        ' Default invoice discount percent from config. isValid compares it against
        ' invoice.discount.max.
        discount_percent = ddx.Config.getConfigDecimal("invoice.discount.default")

        ' The bank GL account defaults to gl.acc.bank. The EFT-specific setting replaces it only
        ' when that setting is above zero. _Process posts direct bank tender to this account.
        directbank_bankglaccno = ddx.Config.getConfigInt("gl.acc.bank")
        If ddx.Config.getConfigInt("invoice.payment.eft.bankglaccountno") > 0 Then
            directbank_bankglaccno = ddx.Config.getConfigInt("invoice.payment.eft.bankglaccountno")
        End If
        ' Uses the invoice currency setting unless it is zero, then falls back to the application
        ' default currency.
        currencyno = AppCore.Utils.coalesceNonZero(ddx.Config.getConfigInt("invoice.currency.default"), ddx.Config.getConfigInt("app.currency.default"))

        ' The rep starts as the active user, because usereditno was just set to ddx.ActiveUserNo.
        repno = usereditno
        'check tax stuff is setup correctly
        Taxsystem.NormalOutput()
        Taxsystem.NormalInput()

        __AllowBelowCost = ddx.Config.getConfigBool("invoice.line.allow_below_cost", True)
        __AllowBelowStockGroupMinMarkup = ddx.Config.AllowBelowStockGroupMinMarkup
        ' A fresh unique_id. _Process passes it to C_Security_Log.SetDocRefNoFromUniqueID together
        ' with the invoice number once posted.
        unique_id = AppCore.Utils.UUID

    End Sub

    ''' <summary>
    ''' Inserts a heading (grouper) line at insertidx, with the index clamped at zero. On an empty
    ''' list the line is appended whatever the index. Calc, the isValid counts, posting and
    ''' DetailsWithoutHeadings all skip heading lines, and UpdateGroupHeadings uses them to start a
    ''' new group. No Calc runs here.
    ''' </summary>
    Public Overridable Function addHeadingLine(ByVal insertidx As Integer) As Inv_Invoice_Detail
        Dim itm As New Inv_Invoice_Detail
        itm.setInvoice(Me)
        itm._ddx = _ddx
        itm.is_grouper = True
        insertidx = Math.Max(0, insertidx)
        If Details.Count = 0 Then
            Details.Add(itm)
        Else
            Details.Insert(insertidx, itm)
        End If


        Return itm
    End Function


    ''' <summary>
    ''' Builds a type A invoice from a goods-received note, one line per received line. isValid is
    ''' called only to run Calc and fill the error text. Its result is ignored, so the caller gets
    ''' an invoice even when it is not yet valid.
    ''' </summary>
    Public Sub InitFromGRV(ByVal ddx As MelreDorContext, ByVal j As melredor.Stock.St_Goods_Receiving)
        __Check_Rules = False
        ' Rules are switched off before Init, so the handler does not start a rule run while
        ' fields are copied. Init leaves the flag as set.
        Init(ddx)

        invoicetype = "A"
        note = j.note
        ' Clears whatever lines exist before copying. Each line is built by the Inv_Invoice_Detail
        ' constructor that takes a received line and this invoice.
        Details.Clear()
        For Each gd As melredor.Stock.St_Goods_Receiving_Detail In j.Details
            Dim d As New Inv_Invoice_Detail(ddx, gd, Me)
            Details.Add(d)
        Next
        isValid()
    End Sub
    ''' <summary>
    ''' Converts a quote. Its details are loaded and AutoWin is run on the quote before Init. Only
    ''' lines marked won, plus heading lines, are copied, so quote lines not won are left out. The
    ''' quote's pay type becomes the invoice type.
    ''' </summary>
    Public Sub InitFromQuote(ByVal ddx As MelreDorContext, ByVal j As melredor.Quote.Quote)
        __Check_Rules = False
        j.Details.Load()
        j.AutoWin()

        Init(ddx)

        invoicetype = j.quotepaytype
        ' A completed quote dates the invoice by its completion date. Otherwise Init's current
        ' date stays.
        If j.datecompleted IsNot Nothing Then invoicedate = j.datecompleted

        ' invoicetype is set before custno because choosing type C clears any customer present at
        ' that moment. Setting custno then runs the handler, which resets rep, discount, due date,
        ' tax system and the customer_* fields. That is why the quote's own values are copied
        ' after it.
        custno = j.custno
        currencyno = j.currencyno
        currency_roe_default = j.currency_roe_default

        repno = j.employeeno
        taxsystemno = j.taxsystemno
        note = j.nota
        orderno = j.orderno
        customer_address = j.customer_address
        customer_billing_addressno = j.customer_billing_addressno
        customer_delivery_address = j.customer_delivery_address
        customer_delivery_addressno = j.customer_delivery_addressno
        customer_name = j.contact
        customer_email = j.contact_email
        customer_number = j.contact_number

        use_freehand_detail = j.use_freehand_detail
        freehand_detail_description = j.freehand_detail_description
        ' The quote's below-cost and below-markup permissions replace the ones Init read from
        ' config.
        __AllowBelowCost = j.allow_belowcost
        __AllowBelowStockGroupMinMarkup = j.allow_belowminstgroupmarkup
        ' Links the quote. _Process later marks each linked quote completed and won.
        setQuote(j)
        Details.Clear()
        For Each qd As melredor.Quote.Quotedetail In j.Details
            If qd.is_won Or qd.is_grouper Then
                ' Each copied line is built from the quote line by the matching Inv_Invoice_Detail
                ' constructor, which also receives this invoice.
                Dim d As New Inv_Invoice_Detail(ddx, qd, Me)
                Details.Add(d)
            End If
        Next
        isValid()
    End Sub

    ''' <summary>
    ''' Creates the next invoice of a recurring schedule as type A, dated at the schedule's
    ''' next_date, with the credit limit check off. _Process later calls Recurinvoice.OnInvoice
    ''' through the posting context.
    ''' </summary>
    Public Sub InitFromRecurringInvoice(ByVal ddx As MelreDorContext, ByVal rinv As Inv_Recur_Invoice)
        __Check_Rules = False
        Init(ddx)
        setRecurinvoice(rinv)

        __Check_CreditLimit = False

        ' Assigning custno runs the handler, which may clear __CustomerVerified and reset branch,
        ' rep, due date and tax system. The lines after it restore the recurring invoice's values.
        ' __CustomerVerified is forced True so a customer password does not block the scheduled
        ' run.
        custno = rinv.custno
        invoicetype = "A"

        ' Setting invoicedate after custno lets the handler recompute due_date from this date plus
        ' the customer's payment terms, or seven days when there are none.
        invoicedate = rinv.next_date
        transactiondate = Date.Now
        __CustomerVerified = True
        branchno = rinv.branchno
        projectno = rinv.projectno
        repno = rinv.repno
        usereditno = ddx.ActiveUserNo
        orderno = rinv.orderno
        ' The tax system is only overridden when the recurring invoice names one. Otherwise the
        ' one chosen by Init or by the customer stays.
        If rinv.taxsystemno IsNot Nothing Then taxsystemno = rinv.taxsystemno

        memo = rinv.memo
        note = rinv.note

        'details
        rinv.Details.Load(ddx)
        For Each rd As Inv_Recur_Invoice_Detail In rinv.Details
            Dim d As New Inv_Invoice_Detail(ddx, rd, Me)
            Details.Add(d)
        Next

        isValid()
    End Sub

#Region "from salesorder"
    ''' <summary>
    ''' Converts a sales order, refusing cancelled orders before any state changes. Only lines
    ''' flagged to invoice now with an allocated quantity above zero, plus headings, are copied.
    ''' This is stricter than AddFrom(sales order), which ignores the invoice-now flag.
    ''' </summary>
    Public Sub InitFromSalesOrder(ByVal ddx As MelreDorContext, ByVal so As melredor.Quote.Qu_Sales_Order)
        __Check_Rules = False
        If so.is_cancelled Then Throw New InvalidBizException("Can't transfer cancelled sales order")
        Init(ddx)

        invoicetype = so.paytype
        __AllowBelowCost = so.allow_belowcost
        __AllowAboveMaxGroupDiscount = so.allow_abovemaxdiscount
        __AllowBelowStockGroupMinMarkup = so.allow_belowminstgroupmarkup
        ' The credit limit check is skipped only when the order's credit limit bypass was
        ' approved.
        __Check_CreditLimit = Not so.creditlimit_bypass_approved

        ' As in the other converters, custno is set after invoicetype and before the remaining
        ' fields. Its handler overwrites rep, branch, warehouse, tax system, currency and the
        ' customer_* fields that follow.
        custno = so.customerno
        note = so.note
        orderno = so.customer_orderno
        customer_address = so.customer_address
        customer_billing_addressno = so.customer_billing_addressno
        customer_delivery_address = so.customer_delivery_address
        customer_delivery_addressno = so.customer_delivery_addressno
        customer_delivery_trackingno = so.customer_delivery_trackingno
        customer_name = so.contact_name
        customer_email = so.contact_email
        customer_number = so.contact_number
        repno = so.repno
        taxsystemno = so.taxsystemno

        use_freehand_detail = so.use_freehand_detail
        freehand_detail_description = so.freehand_detail_description

        branchno = so.branchno
        sending_warehouseno = so.sending_warehouseno
        currencyno = so.currencyno
        currency_roe_default = so.currency_roe_default

        Dim sorderdetail As melredor.Quote.Qu_Sales_Order_Detail
        Dim invdetail As Inv_Invoice_Detail
        Dim is_packinginvoice As Boolean = False
        ' When packing is required and a packing warehouse is configured, stock leaves from that
        ' warehouse. If the order names its own packing warehouse, that one is used instead.
        ' Setting sending_warehouseno also pushes the value onto any existing lines through the
        ' handler.
        If ddx.Config.getConfigBool("salesorder.packing.required", True) AndAlso ddx.Config.getConfigInt("salesorder.packing.warehouse") <> 0 Then
            is_packinginvoice = True
            sending_warehouseno = ddx.Config.getConfigInt("salesorder.packing.warehouse")
            If so.packing_warehouseno IsNot Nothing Then sending_warehouseno = so.packing_warehouseno
        End If

        ' Links the order, so _Process can move its allocated quantities to invoiced and mark it
        ' complete or partly invoiced.
        setSalesorder(so)
        quoteno = so.quoteno
        projectno = so.projectno

        Details.Clear()
        so.Details.Load()
        For Each sorderdetail In so.Details
            ' And binds tighter than Or, so headings pass whatever their quantities are.
            If (sorderdetail.is_invoice_now And sorderdetail.quantity_allocated > 0) Or sorderdetail.is_grouper Then
                invdetail = New Inv_Invoice_Detail(ddx, sorderdetail, Me)
                Details.Add(invdetail)
            End If
        Next
        isValid()
    End Sub

    ''' <summary>
    ''' Copies another invoice's type, customer, address, contact, rep and tax system, plus all its
    ''' lines including headings. Tender amounts, discounts and dates are not copied, so they keep
    ''' Init's defaults.
    ''' </summary>
    Public Sub InitFromInvoice(ByVal ddx As MelreDorContext, ByVal j As Inv_Invoice)
        __Check_Rules = False
        Init(ddx)

        invoicetype = j.invoicetype
        custno = j.custno
        customer_address = j.customer_address
        customer_billing_addressno = j.customer_billing_addressno
        customer_delivery_address = j.customer_delivery_address
        customer_delivery_addressno = j.customer_delivery_addressno
        customer_name = j.customer_name
        customer_email = j.customer_email
        customer_number = j.customer_number
        repno = j.repno
        taxsystemno = j.taxsystemno


        Details.Clear()
        j.Details.Load()
        For Each jd As Inv_Invoice_Detail In j.Details
            Dim d As New Inv_Invoice_Detail(ddx, jd, Me)
            Details.Add(d)
        Next
        isValid()
    End Sub

#End Region

    ''' <summary>
    ''' Converts a job card. Unlike the other converters, Init runs first and the flags follow.
    ''' Stock availability checking is switched off, and the job card's own credit limit,
    ''' below-cost, markup and group-discount permissions are adopted.
    ''' </summary>
    Public Sub InitFromJobcard(ByVal ddx As MelreDorContext, ByVal j As melredor.Jobcard_.Jobcard)
        Init(ddx)
        __Check_StockAvail = False
        __Check_Rules = False
        __Check_CreditLimit = j.__Check_CreditLimit
        __AllowBelowCost = j.__AllowBelowCost
        __AllowBelowStockGroupMinMarkup = j.allow_belowminstgroupmarkup
        __AllowAboveMaxGroupDiscount = j.__AllowAboveMaxGroupDiscount
        invoicetype = j.jobcardtype

        If j.datecompleted IsNot Nothing Then invoicedate = j.datecompleted
        ' Setting custno runs the handler, which blanks the customer_* fields and resets branch,
        ' due date, tax system, warehouse and paidbyno. Those values are copied from the job card
        ' afterwards, which is why the customer details come later in this method.
        custno = j.custno
        branchno = j.branchno
        paidbyno = j.paidbyno
        due_date = j.due_date
        setJobcard(j)
        quoteno = j.quoteno
        taxsystemno = j.taxsystemno
        sending_warehouseno = j.sending_warehouseno
        projectno = j.projectno
        ' The job card's till is used only when it has one; otherwise Init's till stays.
        If j.TillNo IsNot Nothing Then tillno = j.TillNo

        Details.Clear()
        j.Details.Load()
        For Each jd As melredor.Jobcard_.Jobdetails In j.Details
            Dim d As New Inv_Invoice_Detail(ddx, jd, Me)

            Details.Add(d)
        Next
        note = j.note1
        memo = j.memo


        orderno = j.orderclient


        customer_address = j.customer_address
        customer_billing_addressno = j.customer_billing_addressno
        customer_delivery_address = j.customer_delivery_address
        customer_delivery_addressno = j.customer_delivery_addressno
        ' The invoice name prefers the job card's customer_name and falls back to its contact.
        customer_name = AppCore.Utils.coalesce(j.customer_name, j.contact)
        customer_vatno = j.customer_vatno
        customer_email = j.contact_email
        customer_number = j.contact_telno

        ' Payment amounts are copied as tendered on the job card. Each assignment reruns Calc,
        ' which recomputes on-account, change and third-party finance from them.
        amount_cash = j.amount_cash
        amount_cheque = j.amount_cheque
        amount_debitcard = j.amount_debitcard
        amount_creditcard = j.amount_creditcard
        amount_directbank = j.amount_directbank
        amount_voucher = j.amount_voucher
        amount_other = j.amount_other

        voucher_no = j.voucher_no
        discount_percent = j.discount_percent
        directbank_bankglaccno = j.directbank_bankglaccno

        inv_3rdparty_financeno = j.inv_3rdparty_financeno
        amount_3rdparty_finance = j.amount_3rdparty_finance

        repno = j.employeeno
        rep2no = j.rep2no

        use_freehand_detail = j.use_freehand_detail
        freehand_detail_description = j.freehand_detail_description

        isValid()
    End Sub

    ''' <summary>
    ''' After loading from storage, a row with no due_vat takes the tax total. A row with no tax
    ''' system gets the current one for the context.
    ''' </summary>
    Private Sub Inv_Invoice_AfterLoad() Handles Me.AfterLoad
        If due_vat = 0 And taxtotal <> 0 Then due_vat = taxtotal
        If Me.taxsystemno Is Nothing Then
            setTaxsystem(C_Tax_System.Current(_ddx))
        End If
    End Sub


    ''' <summary>
    ''' Reprices every stock line through its own ResetPrice, skipping lines without stock. The
    ''' customer's discount rate is applied only when no invoice discount is set. Cash, cheque,
    ''' card, direct bank and other tender are zeroed; voucher, loyalty and finance amounts are left
    ''' as they are. Each zeroing raises the handler and so reruns Calc.
    ''' </summary>
    Public Sub ResetPrices()
        For Each idt In Details
            If idt.stockno Is Nothing Then Continue For
            idt.ResetPrice()
        Next

        'shorthand
        If custno IsNot Nothing AndAlso discount_percent = 0 Then
            discount_percent = Cust.discountrate
        End If

        'Need to recalculate payment fields.


        amount_cash = 0
        amount_cheque = 0
        amount_creditcard = 0
        amount_debitcard = 0
        amount_directbank = 0
        amount_other = 0

    End Sub

    ''' <summary>
    ''' Central recalculation hook: it keeps the fields that depend on the changed one consistent,
    ''' then runs Calc. It does nothing once auditno is set, so a posted invoice is never
    ''' recalculated. Assignments inside it raise the handler again, and Calc's busy flag stops
    ''' recursion within one calculation.
    ''' </summary>
    Private Sub Inv_Invoice_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles MyBase.PropertyChanged
        If auditno IsNot Nothing Then Return


        ' An entered discount amount becomes a percentage of totalex, rounded to one decimal by
        ' SmartRoundPreferRoundNumber. For example, 50 off an exclusive 1000 gives 5. Calc later
        ' recomputes discount_amount from that percent.
        If e.PropertyName = "discount_amount" And totalex > 0 Then
            discount_percent = AppCore.Utils.SmartRoundPreferRoundNumber((discount_amount / totalex) * 100, 1)
        End If


        ' Loyalty redemption needs a customer, so both loyalty amounts are zeroed whenever there
        ' is none.
        If custno Is Nothing Then
            amount_loyalty_points = 0
            amount_loyalty_currency = 0
        End If


        ' Switching to type C drops the customer. The resulting custno change runs the no-customer
        ' branch below.
        If e.PropertyName = "invoicetype" Then
            If invoicetype = "C" Then
                If custno IsNot Nothing Then custno = Nothing
            End If
        End If

        ' A customer change optionally reprices every line, controlled by invoice.reset_prices. It
        ' then either loads the customer's defaults or restores cash-sale defaults.
        If e.PropertyName = "custno" Then
            If _ddx.Config.getConfigBool("invoice.reset_prices", True) Then
                ResetPrices()
            End If
            If custno IsNot Nothing Then
                loadCust()

                If Not String.IsNullOrEmpty(Cust.verification_password) Then
                    __CustomerVerified = False
                End If
                ' The stored customer details are blanked so the report properties fall back to
                ' the customer record and its addresses.
                customer_name = Nothing


                customer_vatno = Nothing
                customer_email = Nothing
                customer_number = Nothing
                customer_address = Nothing
                customer_billing_addressno = Nothing
                customer_delivery_address = Nothing
                customer_delivery_addressno = Nothing
                discount_percent = Cust.discountrate
                ' The customer's branch is used only when the customer has one.
                If Cust.branchno IsNot Nothing Then branchno = Cust.branchno

                ' With the default-to-customer-rep setting on, the customer's rep is used when
                ' there is one. When there is none, or when the setting is off, the active user
                ' becomes rep.
                If _ddx.Config.getConfigBool("invoice.default_to_customer_rep", True) Then
                    If Cust.rep_empno IsNot Nothing Then
                        repno = Cust.rep_empno
                    Else
                        repno = _ddx.ActiveUserNo
                    End If
                Else
                    repno = _ddx.ActiveUserNo
                End If

                ' Customers without payment terms are due seven days from today. Otherwise the due
                ' date is today plus the terms' paidwithindays.
                If Cust.paymenttermsno Is Nothing Then
                    Me.due_date = Date.Today.AddDays(7)
                Else
                    Cust.loadPaymentterms()
                    Me.due_date = Date.Today.AddDays(Cust.Paymentterms.paidwithindays)
                End If

                ' When the paydate setting is on and the credit application has a salary payday,
                ' that day of this month becomes the due date. If it has already passed, it moves
                ' a month on: on the 20th with payday 15, the due date is the 15th of next month.
                ' DateSerial rolls an oversized day forward, so payday 31 in a 30-day month gives
                ' the 1st of the next month.
                If _ddx.Config.getConfigBool("invoice.customer.duedate.default_to_paydate", True) Then
                    Cust.CreditApplication.Load()
                    If Cust.CreditApplication.Other IsNot Nothing AndAlso Cust.CreditApplication.Other.employer_salary_payday > 0 Then
                        Me.due_date = DateSerial(Date.Today.Year, Date.Today.Month, Cust.CreditApplication.Other.employer_salary_payday)
                        If Date.Today > due_date Then
                            due_date = due_date.Value.AddMonths(1)
                        End If
                    End If
                End If

                ' The customer's tax system, warehouse and currency override Init's when present.
                ' Each assignment triggers its own branch of this handler; for example, the
                ' currency branch reprices lines.
                If Cust.taxsystemno IsNot Nothing Then
                    taxsystemno = Cust.taxsystemno
                    loadTaxsystem()
                End If
                If Cust.defaultwarehouseno IsNot Nothing Then
                    sending_warehouseno = Cust.defaultwarehouseno
                End If

                If Cust.currencyno IsNot Nothing Then
                    currencyno = Cust.currencyno
                End If
                ' paidbyno is always copied, even when Nothing. _Process posts the customer ledger
                ' rows to paidbyno instead of the customer when it is set.
                paidbyno = Cust.paidbyno


            Else
                'remove customer specific stuff
                customer_name = Nothing
                customer_vatno = Nothing
                customer_address = Nothing
                customer_email = Nothing
                customer_number = Nothing
                ' Without a customer the invoice is due on its own date and counted as paid.
                ' Branch, warehouse and rep return to the context defaults.
                due_date = invoicedate
                is_paid = True
                discount_percent = 0
                paidbyno = Nothing
                __CustomerVerified = True

                branchno = _ddx.DefaultBranchNo
                sending_warehouseno = _ddx.DefaultWarehouseno
                repno = _ddx.ActiveUserNo
            End If

        End If

        ' Points to redeem are clamped between zero and the customer's points, then converted to
        ' currency by the card type. Without a card type both amounts are zeroed. Setting
        ' amount_loyalty_currency runs the next branch, which converts back to points.
        If e.PropertyName = "amount_loyalty_points" Then
            If custno IsNot Nothing Then
                loadCust()
                If amount_loyalty_points > Cust.loyaltycard_points Then amount_loyalty_points = Cust.loyaltycard_points
                If amount_loyalty_points < 0 Then amount_loyalty_points = 0
                If Cust.loyaltycard_typeno Is Nothing Then
                    amount_loyalty_currency = 0
                    amount_loyalty_points = 0
                Else
                    Cust.loadLoyaltycard_Type()
                    amount_loyalty_currency = Cust.Loyaltycard_Type.PointsToValue(amount_loyalty_points)
                End If
            End If
        End If


        ' Redeemed currency is capped at due and converted to points by the card type, so points
        ' and currency stay paired whichever one the user edited.
        If e.PropertyName = "amount_loyalty_currency" Then
            If custno IsNot Nothing Then
                loadCust()
                If amount_loyalty_currency > due Then amount_loyalty_currency = due
                If Cust.loyaltycard_typeno Is Nothing Then
                    amount_loyalty_currency = 0
                    amount_loyalty_points = 0
                Else
                    Cust.loadLoyaltycard_Type()
                    amount_loyalty_points = Cust.Loyaltycard_Type.ValueToPoints(amount_loyalty_currency)
                End If
            End If
        End If


        ' Checks the invoice date against the GL not-before and not-after dates, recording any
        ' problem as a column error. It then recomputes due_date: equal to invoicedate without a
        ' customer, otherwise invoicedate plus the payment terms or seven days. A missing date
        ' sets the error and returns before Calc.
        If e.PropertyName = "invoicedate" Then
            'use a different postdate, cause we want to be exact
            SetColumnError("invoicedate", "")
            If invoicedate Is Nothing Then
                SetColumnError("invoicedate", "Invoice Date Required")
                Return
            End If
            ' Both limits come from config as dates, and each failing side replaces the column
            ' error set just before.
            Dim nostart As Date = _ddx.Config.getConfigDate("gl.date.notbefore")
            Dim noend As Date = _ddx.Config.getConfigDate("gl.date.notafter")

            If invoicedate > noend Then
                SetColumnError("invoicedate", "Date after Not Post After setting: " & noend.ToShortDateString())
            End If

            If invoicedate < nostart Then
                SetColumnError("invoicedate", "Date before 'Not Post Before' setting: " & nostart.ToShortDateString())
            End If

            If custno Is Nothing Then
                due_date = invoicedate
            Else
                Dim d As Date = CDate(invoicedate)
                If Cust.paymenttermsno Is Nothing Then
                    due_date = d.AddDays(7)
                Else
                    Cust.loadPaymentterms()
                    due_date = d.AddDays(Cust.Paymentterms.paidwithindays)
                End If
            End If
        End If

        ' voucher_no can hold several comma-separated numbers. The balances of those that exist
        ' are summed into VoucherBalance. Unknown numbers add nothing here but make isValid fail.
        If e.PropertyName = "voucher_no" Then

            VoucherBalance = 0
            For Each _voucherno As String In VoucherNumbers
                If Inv_Gift_Voucher.Exists(_ddx, _voucherno) Then
                    Dim v As Inv_Gift_Voucher = Inv_Gift_Voucher.FindOrCreate(_ddx, _voucherno)
                    VoucherBalance += v.balance
                End If
            Next
            PropertyHasChanged("VoucherBalance")
        End If


        ' Moves every line, headings included, to the new sending warehouse.
        If e.PropertyName = "sending_warehouseno" Then
            For Each det In Details
                det.sending_warehouseno = sending_warehouseno
            Next
        End If


        ' Recomputes currency_roe_default as the multiplying exchange rate from the application
        ' default currency to the chosen one. The default currency itself, no currency, or a zero
        ' rate all give 1. Lines are then repriced. _Process multiplies posted amounts by this
        ' rate.
        If e.PropertyName = "currencyno" Then
            If currencyno IsNot Nothing Then
                Dim c_default As Integer = _ddx.Config.getConfigInt("app.currency.default")
                If currencyno = c_default Then
                    currency_roe_default = 1
                Else
                    currency_roe_default = C_Currency.GetMulExchangeRate(_ddx, _ddx.Config.getConfigInt("app.currency.default"), CInt(currencyno))
                    If currency_roe_default = 0 Then currency_roe_default = 1
                End If
            Else
                currency_roe_default = 1
            End If
            ResetPrices()
        End If


        ' Calc sets totalinc, so this branch runs from inside calculations. With property events
        ' suspended, it runs the rules and recalculates, then returns without the trailing Calc
        ' below. Exceptions are rethrown after events resume.
        If e.PropertyName = "totalinc" Then
            Try
                SuspendPropertyChangeEvent()
                CheckRules()
                Calc()
            Catch ex As Exception
                Throw
            Finally
                ResumePropertyChangeEvent()
            End Try
            Return
        End If

        ' Any other change recalculates. Exceptions from Calc are discarded here, so a field
        ' assignment never throws because of a calculation.
        Try
            Calc()
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Appends lines of another sales order: headings and lines with any allocated quantity,
    ''' whether or not flagged to invoice now. Unlike InitFromSalesOrder, the order is not linked to
    ''' this invoice.
    ''' </summary>
    Public Sub AddFrom(ByVal so As melredor.Quote.Qu_Sales_Order)
        so.Details.Load()
        For Each d As melredor.Quote.Qu_Sales_Order_Detail In so.Details
            If d.is_grouper Or d.quantity_allocated > 0 Then
                Dim o As New Inv_Invoice_Detail(_ddx, d, Me)
                Details.Add(o)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends every quote line, won or not, without linking the quote.
    ''' </summary>
    Public Sub AddFrom(ByVal so As melredor.Quote.Quote)
        so.Details.Load()
        For Each d As melredor.Quote.Quotedetail In so.Details
            Dim o As New Inv_Invoice_Detail(_ddx, d, Me)
            Details.Add(o)
        Next
    End Sub

    ''' <summary>
    ''' Appends all job card lines and switches off the stock availability check, as InitFromJobcard
    ''' does.
    ''' </summary>
    Public Sub AddFrom(ByVal jc As melredor.Jobcard_.Jobcard)
        __Check_StockAvail = False
        jc.Details.Load()
        For Each d As melredor.Jobcard_.Jobdetails In jc.Details
            Dim o As New Inv_Invoice_Detail(_ddx, d, Me)
            Details.Add(o)
        Next
    End Sub

    ''' <summary>
    ''' Adds one unit of a stock item and returns the new line. The stock record is loaded through
    ''' the context and must pass isValidExtended and be active; otherwise InvalidBizException is
    ''' thrown before the line joins Details. Without a unit, the stock's default unit is used.
    ''' </summary>
    Public Function addLine(ByVal stockno As Integer, ByVal unitno As Integer?, Optional ByVal rule_action As Inv_Rule_Action = Nothing) As Inv_Invoice_Detail
        Dim invdetail As New Inv_Invoice_Detail
        ' A line created by a rule action records the action's number. Such lines skip CheckRules
        ' at the end, so a rule that adds a line does not start another rule run.
        If rule_action IsNot Nothing Then
            invdetail._temp_rule_actionno = rule_action.ruleactionno
        End If
        invdetail.Init(_ddx)
        invdetail.setInvoice(Me)
        Dim stmaster As melredor.Stock.Stmaster = _ddx.Load(Of melredor.Stock.Stmaster)(stockno)
        invdetail.setStock(stmaster)

        If Not invdetail.Stock.isValidExtended Then
            Throw New InvalidBizException(String.Format("Stock Item Invalid: {0} - {1}", invdetail.Stock.stcode, invdetail.Stock.Error))
        End If

        If Not invdetail.Stock.isactive Then
            Throw New InvalidBizException(String.Format("Stock Item Not Active: {0}", invdetail.Stock.stcode))
        End If

        invdetail.quantity = 1

        If unitno Is Nothing Then

            unitno = invdetail.Stock.UnitDefaultNo
        End If
        invdetail.stock_unitno = unitno
        Details.Add(invdetail)
        ' Calc runs before the event, so listeners see updated totals.
        Calc()
        RaiseEvent ItemAddedOrChanged(invdetail)
        If rule_action Is Nothing Then
            CheckRules()
        End If

        Return invdetail
    End Function

    ''' <summary>
    ''' Runs the invoice rules through InvoiceServices, but only when rules are on and the invoice
    ''' is not posted. Unlike isValid, it ignores any rule errors.
    ''' </summary>
    Public Sub CheckRules()
        If __Check_Rules Then
            If auditno IsNot Nothing Then Return
            Dim rules_system As New InvoiceServices(Me)
            rules_system.CheckRules()
        End If
    End Sub

    ''' <summary>
    ''' Spreads the invoice discount and any discount stock items over the other lines, in
    ''' proportion to each line's exclusive total. The results are stored in discount_on_total and
    ''' linetotal_exc_min_totaldisc. For example, discount_amount 10 over lines of 60 and 40 gives 6
    ''' and 4. Headings are skipped, and a line gets zero when its own exclusive total or the sum is
    ''' zero.
    ''' </summary>
    Public Sub _DistributeDiscountOnTotal()
        Dim orig_d As Decimal = discount_amount
        Dim discount_items_total As Decimal = 0
        Dim discount_line_totals As Decimal = 0

        For Each det As Inv_Invoice_Detail In Details.asList
            If det.is_grouper Then Continue For
            If det.stockno IsNot Nothing Then
                If det.Stock.is_discount Then
                    ' Discount items carry negative inclusive totals, so negating gives a positive
                    ' amount to spread. Lines without stock enter neither sum but still receive a
                    ' share below.
                    discount_items_total += (det.linetotal_inc * -1)
                Else
                    discount_line_totals += det.linetotal_exc
                End If
            End If
        Next

        For Each det As Inv_Invoice_Detail In Details.asList
            If det.is_grouper Then Continue For
            If det.stockno IsNot Nothing Then
                If det.Stock.is_discount Then Continue For
            End If
            If discount_line_totals = 0 Or det.linetotal_exc = 0 Then
                det.discount_on_total = 0
            Else
                'By discounts
                Dim first_d As Decimal = ((orig_d / discount_line_totals) * det.linetotal_exc)
                ' The discount items' share is inclusive, so the line's vat type converts it to
                ' exclusive before it is added to the invoice-discount share.
                first_d += det.Vattype.ExclusiveFromInclusive((discount_items_total / discount_line_totals) * det.linetotal_exc, True, 3)
                det.discount_on_total = first_d
            End If
            det.linetotal_exc_min_totaldisc = det.linetotal_exc - det.discount_on_total

        Next
    End Sub

    Private __CalcBusy As Boolean = False
    ''' <summary>
    ''' Recomputes every header total from the lines, whose own totals must already be current.
    ''' __CalcBusy makes nested calls return, which matters because the assignments below raise the
    ''' handler that calls Calc again. Nothing happens until Details is loaded, or once the invoice
    ''' is posted.
    ''' </summary>
    Public Sub Calc()
        If __CalcBusy Then Return
        'Calculate the whole invoice - ASSUMES ALL DETAIL LINES ALREADY LINETOTALED (INC/EXC)

        'e=net
        'i=net+gst
        'd=due amount
        'discount_total=d-(i-(discount*linetotal)

        If Not Details.IsLoaded Then Return
        If auditno IsNot Nothing Then Return
        __CalcBusy = True
        Try
        Dim total_i As Decimal = 0
        Dim total_e As Decimal = 0
        Dim due_i As Decimal = 0
        Dim due_e As Decimal = 0
        Dim due_d As Decimal = 0
        Dim total_discount_line As Decimal = 0
        Dim total_discount_disc As Decimal = 0
        Dim discount_items_vat As Decimal = 0
        ' This first distribution uses the previous discount_amount. discount_amount is recomputed
        ' below and distributed again at the end, so discount_on_total ends up matching the final
        ' figure.
        _DistributeDiscountOnTotal()

        For Each det As Inv_Invoice_Detail In Details
            If det.is_grouper Then Continue For

            ' Tax on lines with a positive inclusive total adds to total_i, and other lines
            ' subtract it. The tax of discount items is also gathered separately so due_vat can
            ' add it back.
            If det.linetotal_inc > 0 Then
                total_i += det.vatamount
            Else
                total_i -= det.vatamount
                If det.stockno IsNot Nothing AndAlso det.Stock.is_discount Then discount_items_vat += det.vatamount
            End If
            ' The exclusive sum uses unrounded line totals; rounding to two places happens once,
            ' on the sums.
            total_e += det.linetotal_exc_notrounded
            total_discount_line += det.line_discount_amt
            total_discount_disc += det.Vattype.amountFromExclusive(det.discount_on_total, False)

        Next

        ' Example: one line of 100 exclusive with 15 tax gives total_e 100, total_i 15 and due_i
        ' 115, which later becomes totalinc.
        due_i = AppCore.Utils.SmartRoundPreferRoundNumber((total_e + total_i), 2)
        due_d = (total_i - total_discount_disc) + discount_items_vat

        taxtotal = AppCore.Utils.SmartRound(total_i, 2)
        totalex = AppCore.Utils.SmartRound(total_e, 2)
        ' The invoice discount is a percentage of the exclusive total: 10 percent of 100 gives 10.
        discount_amount = AppCore.Utils.SmartRound(((total_e * discount_percent) / 100), 2)

        total_discount_disc = AppCore.Utils.SmartRound(total_discount_disc, 2)

        ' The tax system is loaded here because its normal output rate is used below to take the
        ' tax share of rounding out of due_vat.
        loadTaxsystem()

        Dim tax_rate As C_Vattable = Taxsystem.NormalOutput()

        ' Type C invoices never carry deposit_paid.
        If invoicetype = "C" And deposit_paid <> 0 Then
            deposit_paid = 0
        End If

        ' due_e starts at the gross total minus any deposit already paid. When discount_amount is
        ' not zero, it also loses the invoice discount plus the total of the discount_on_total
        ' values converted by each line's vat type.
        due_e = due_i - deposit_paid
        If discount_amount <> 0 Then
            due_e -= (discount_amount + total_discount_disc)
        End If

        ' The sum of all tender kinds, including vouchers and loyalty. It becomes amount_tendered
        ' once on-account and finance amounts are added.
        Dim payment_due_total As Decimal = amount_cash + amount_cheque + amount_creditcard + amount_debitcard + amount_directbank + amount_voucher + amount_loyalty_currency + amount_other

        ' The deposit flag only survives on type A invoices. When set, all tender counts as a
        ' deposit on the invoice and is taken off due_e, and _Process describes the customer
        ' payment row as a deposit.
        If invoicetype <> "A" Then
            is_amount_not_on_account_depost = False
        End If

        If is_amount_not_on_account_depost Then
            deposit_on_invoice = payment_due_total
            due_e -= deposit_on_invoice
        End If

        ' Type C always rounds due down; type A does so when invoice.rounding.onaccount is on or
        ' cash is tendered; custom rounding disables it. rounding then holds due minus due_e. For
        ' example, if RoundDownToSetting turns 115.03 into 115.00, rounding is -0.03, which
        ' _Process posts as a rounding adjustment.
        Dim should_round_down As Boolean = False

        If invoicetype = "C" Then
            should_round_down = True
        Else
            should_round_down = _ddx.Config.getConfigBool("invoice.rounding.onaccount", True)
            If amount_cash > 0 Then
                should_round_down = True
            End If
        End If

        If __CustomRounding Then should_round_down = False

        If should_round_down Then
            due = RoundDownToSetting(_ddx, due_e)
        Else
            due = due_e
        End If

        If __CustomRounding Then
            SuspendPropertyChangeEvent()
            due = due_e - rounding
            ResumePropertyChangeEvent()
        Else
            rounding = due - (due_e)
        End If


        ' For payouts (negative due), tender is negated so the arithmetic below works with the
        ' same signs as a sale.
        If due < 0 Then payment_due_total *= -1

        'due tax
        If total_i > 0 Then
            ' When there is tax, due_vat loses the tax share of the rounding: the absolute
            ' rounding times the normal output rate, then rounded to cents.
            due_d = due_d - System.Math.Abs(rounding * tax_rate.rate)
            due_d = AppCore.Utils.SmartRound(due_d, 2)
        End If
        due_vat = due_d

        ' A third-party financer takes whatever due is not covered by tender, plus any deposit
        ' counted on the invoice. Without a financer the financed amount is zeroed.
        If inv_3rdparty_financeno IsNot Nothing Then
            amount_3rdparty_finance = (due - payment_due_total) + deposit_on_invoice
            payment_due_total += amount_3rdparty_finance
        Else
            amount_3rdparty_finance = 0
        End If


        ' For type A, the remainder of due after tender becomes the on-account amount. With no
        ' direct bank payment and no return or trade-in line, a negative remainder is raised to
        ' zero. Example: due 115 with 15 cash leaves 100 on account and is_paid False.
        If invoicetype = "A" Then
            Dim amount_onacc As Decimal = (due - payment_due_total) + deposit_on_invoice
            If amount_directbank = 0 Then
                Dim has_returns As Boolean = False
                If Details.IsLoaded Then
                    For Each si As Inv_Invoice_Detail In Details
                        If si.is_grouper Then Continue For
                        If si.is_return Or si.Stock.is_trade_in Or si.is_tradein Then has_returns = True
                    Next
                End If
                If Not has_returns Then
                    If amount_onacc < 0 Then amount_onacc = 0
                    'this one because we can't draw from the bank if we don't need to
                End If
            End If

            ' With must_use_credit_balance on and a credit balance, on account is at least that
            ' credit, capped at due_e. For example, a balance of -30 with 115 cash on a due of 115
            ' moves 30 onto account, so tender totals 145 and change becomes 30.
            If _ddx.Config.getConfigBool("invoice.payment.must_use_credit_balance", True) Then
                If CustomerBalance < 0 AndAlso due > 0 Then
                    Dim max_credit_available As Decimal = CustomerBalance * -1
                    amount_onacc = Math.Max(Math.Min(max_credit_available, due_e), amount_onacc)
                End If
            End If

            amount_onaccount = amount_onacc

            ' is_paid follows on account exactly: any amount on account, even a negative one,
            ' leaves the invoice unpaid.
            If amount_onaccount = 0 Then
                is_paid = True
            Else
                is_paid = False
            End If
            payment_due_total += amount_onaccount
        End If

        ' amount_tendered is the total of tender, finance and on-account amounts. change is what
        ' exceeds due after any deposit counted on the invoice; for example, 120 cash on a due of
        ' 115 gives change 5.
        amount_tendered = payment_due_total
        totalinc = due_i
        total_discount_line = AppCore.Utils.SmartRound(total_discount_line, 2)
        total_discount_amt = discount_amount + total_discount_line


        ' The overall discount percent is taken against the gross before line discounts. For
        ' example, line discounts of 100 on a totalex of 900 with no invoice discount give 10
        ' percent. It is left unchanged when totalex is zero.
        If totalex = 0 Then
        Else

            Dim gross_total As Decimal = totalex + total_discount_line
            total_discount_perc = Math.Round((total_discount_amt / gross_total) * 100, 2)

        End If

        change = amount_tendered - due - deposit_on_invoice

        _DistributeDiscountOnTotal() 'distribute discounts

        Finally
            ' The busy flag is released in Finally, so an exception does not block later
            ' calculations.
            __CalcBusy = False
        End Try
    End Sub

    ''' <summary>
    ''' Checks the invoice in a fixed order and stops at the first problem, leaving its text in
    ''' _error and returning False; some checks also set column errors. Calc runs first with its
    ''' exceptions discarded, so the checks see current totals. Process throws with _error when this
    ''' returns False.
    ''' </summary>
    Public Function isValid() As Boolean
        _error = ""

        ClearErrors()
        Try
            Calc()
        Catch ex As Exception
        End Try

        If __Check_Rules AndAlso auditno Is Nothing Then
            Dim rules_system As New InvoiceServices(Me)
            rules_system.CheckRules()
            ' Only the first rule error is reported.
            For Each rule_error As String In rules_system.RulesErrors
                _error = rule_error
                Return False
            Next
        End If
        Dim msg As String = ""

        If invoicedate Is Nothing Then
            msg = "Invoice Date Empty"
        Else
            ' isValidPostDate returns Nothing for an acceptable date, and any returned text
            ' becomes the error.
            msg = _ddx.Config.isValidPostDate(CDate(invoicedate))

        End If
        If msg IsNot Nothing Then
            _error = msg
            Return False
        End If

        If taxsystemno Is Nothing Then
            _error = "Tax System Empty"
            SetColumnError("taxsystemno", "Tax System Empty")
            Return False
        End If

        'check stock you can't take out the same one twice
        Dim dupdetailAr As New HashSet(Of String)
        ' Each line validates itself, and a serial number may appear only once per stock item
        ' across all lines whose serials are loaded. The error names the line by its position
        ' counting from one.
        For Each idt As Inv_Invoice_Detail In Details
            If Not idt.isValid() Then
                _error = String.Format("Line#{0}[{1}] - {2}", Details.IndexOf(idt) + 1, idt.StCode, idt.Error)
                Return False
            End If
            If idt.Serials.IsLoaded Then
                For Each det As Inv_Invoice_Detail_Serial In idt.Serials
                    Dim key As String = AppCore.Utils.cachekeybuild(idt.stockno, det.serialno)
                    If dupdetailAr.Contains(key) Then
                        Dim err_msg As String = String.Format("Duplicate Serial Number - {0}/{1}", idt.lookupcode, det.serialno)
                        idt.SetColumnError("Serials", err_msg)
                        SetColumnError("", err_msg)
                        Return False
                    End If
                    dupdetailAr.Add(key)
                Next
            End If
        Next

        'check branch setting
        'check warehouse setting


        If branchno Is Nothing Then
            _error = "Branch not set"
            Return False
        Else
            ' The branch must have a default warehouse.
            loadBranch()
            If Branch.warehouseno Is Nothing Then
                _error = "Default Branch Warehouse not set"
                Return False
            End If
        End If

        ' Cheque, card, direct bank and voucher amounts may not be negative; cash is not checked
        ' here.
        If amount_cheque < 0 Then
            _error = "cheque amount can't be below zero"
            Return False
        End If

        If amount_creditcard < 0 Then
            _error = "credit card amount can't be below zero"
            Return False
        End If

        If amount_debitcard < 0 Then
            _error = "debit card amount can't be below zero"
            Return False
        End If

        If amount_directbank < 0 Then
            _error = "direct bank amount can't be below zero"
            Return False
        End If

        'make amount_voucher don't go below 0

        If amount_voucher < 0 Then
            _error = "voucher amount can't be below zero"
            Return False
        End If


        If tillno = 0 Then
            _error = "Tillno not set"
            Return False

        End If

        ' The configured maximum is read as an integer and compared with the decimal percent.
        If discount_percent > _ddx.Config.getConfigInt("invoice.discount.max") Then
            _error = "Invoice discount more than maximum allowed"
            Return False
        End If


        ' Type A needs an active, verified customer, who must not be suspended when anything goes
        ' on account. The customer also needs an order number when one is required. When
        ' uniqueness is configured, that order number must not have been used before; the quote
        ' and sales order numbers are passed to OrderNumberHasBeenUsed with it.
        If Me.invoicetype = "A" Then
            If custno Is Nothing Then
                _error = "Customer not Selected"
                Return False
            End If

            loadCust()
            If Cust.is_suspended AndAlso amount_onaccount > 0 Then
                _error = "Customer's Account Suspended"
                Return False
            End If

            If Not Cust.aktief Then
                _error = "Customer Not Active"
                Return False
            End If

            If Not __CustomerVerified Then
                _error = "Customer Not Verified"
                Return False
            End If

            If Cust.order_required AndAlso String.IsNullOrEmpty(orderno) Then
                _error = "Customer Order Number Required"
                Return False
            End If

            If _ddx.Config.getConfigBool("customer.order_number.unique", True) AndAlso Not String.IsNullOrEmpty(orderno) Then
                If Me.custno IsNot Nothing AndAlso Me.custno <> 0 Then
                    Dim ordered_used_response = melredor.Customer.DbMasterExtended.OrderNumberHasBeenUsed(_ddx, CInt(Me.custno), Me.orderno, Me.quoteno, Me.salesorderno)
                    If ordered_used_response.HasBeenUsed = True Then
                        _error = ordered_used_response.GetInUseMessage
                        Return False
                    End If
                End If
            End If

            ' On account may not exceed a positive invoice total.
            If totalinc > 0 AndAlso amount_onaccount > totalinc Then
                _error = "Customer can not have more on account than invoice total"
                Return False
            End If

            ' On account may be at most invoice.onaccount.maximum_percent of due, rounded up,
            ' after any credit balance is discounted. Example: with a limit of 50, due 200 and 120
            ' on account give 60 percent and fail. With a balance of -40 the credit is taken off,
            ' leaving 80, or 40 percent, which passes. The left and deposit figures only feed the
            ' message.
            If Not __AllowAboveMaxOnAccountPercent Then
                Dim ONACCOUNT_MAX_PERCENT As Integer = _ddx.Config.getConfigInt("invoice.onaccount.maximum_percent")
                Dim credit_account_novat_left As Decimal = due
                Dim credit_account_novat_total As Decimal = amount_onaccount
                Dim credit_use As Decimal = 0

                Dim credit_account_novat_deposit As Decimal = 0

                If CustomerBalance < 0 AndAlso due > 0 Then
                    credit_use = CustomerBalance * -1
                    credit_account_novat_left = due - credit_use
                    credit_account_novat_total = amount_onaccount - credit_use
                End If

                Dim credit_account_percent As Decimal = 0

                If due = 0 Then
                Else
                    credit_account_novat_deposit = (due * ONACCOUNT_MAX_PERCENT) / 100
                    credit_account_novat_left = Math.Max(0, credit_account_novat_left - credit_account_novat_deposit)
                    credit_account_percent = Math.Ceiling((credit_account_novat_total / due) * 100)


                End If
                If credit_account_percent > ONACCOUNT_MAX_PERCENT Then
                    _error = String.Format("On Account more than allowed {0}% (Credit:R{1:n},Required:R{2:n},Left:R{3:n},Deposit:{4:n})", ONACCOUNT_MAX_PERCENT, credit_use, credit_account_novat_total, credit_account_novat_left, credit_account_novat_deposit)
                    Return False
                End If
            End If

        End If

        ' The credit limit applies only when it is enabled, a customer is set and something goes
        ' on account. CustomerCreditAvailable already subtracts this invoice's on-account amount.
        If custno IsNot Nothing AndAlso __Check_CreditLimit AndAlso amount_onaccount > 0 AndAlso Me.CustomerCreditAvailable < 0 Then

            loadCust()
            _error = String.Format("Customer {0} does not have enough credit", Cust.dbcode)
            Return False
        End If

        ' Customers past their payment terms are blocked when customer.blockinvoicewhenoverterms
        ' is on.
        If custno IsNot Nothing AndAlso _ddx.Config.getConfigBool("customer.blockinvoicewhenoverterms", True) Then

            loadCust()
            If Cust.IsOverTerms(_ddx) Then

                _error = String.Format("Customer {0} has exceeded payment terms", Cust.dbcode)
                Return False
            End If
        End If


        ' With the clock-in requirement on, invoices not tied to a sales order need each rep that
        ' is set to have an active time clock entry.
        If _ddx.Config.getConfigBool("employee.timeclock.invoice.process.require_clockin", True) Then
            If salesorderno Is Nothing Then
                If repno IsNot Nothing Then
                    Dim rep_timeclock As melredor.Employee.Emp_Timeclock = Rep.GetActiveTimeClock(_ddx)
                    If rep_timeclock Is Nothing Then
                        _error = "Rep is not clocked in"
                        Return False
                    End If
                End If

                If rep2no IsNot Nothing Then
                    Dim rep2_timeclock As melredor.Employee.Emp_Timeclock = Rep2.GetActiveTimeClock(_ddx)
                    If rep2_timeclock Is Nothing Then
                        _error = "Rep2 is not clocked in"
                        Return False
                    End If
                End If
            End If
        End If

        ' At least one non-heading line is needed.
        If DetailsWithoutHeadings.Count = 0 Then
            _error = "No Items on Invoice"
            Return False
        End If

        ' A voucher amount needs voucher numbers. Each number must be registered and not expired
        ' on the invoice date, and vouchers without an expiry pass. The amount may not exceed the
        ' summed VoucherBalance kept by the handler.
        If String.IsNullOrEmpty(voucher_no) Then
            If amount_voucher > 0 Then
                _error = "VoucherNo required"
                SetColumnError("voucher_no", _error)
                Return False
            End If
        Else

            For Each voucherno As String In Me.VoucherNumbers
                If Inv_Gift_Voucher.Exists(_ddx, voucherno) Then
                    Dim giftvoucher As Inv_Gift_Voucher = Inv_Gift_Voucher.FindOrCreate(_ddx, voucherno)
                    If giftvoucher.expiry_date Is Nothing Then Continue For
                    If AppCore.Utils.dateonly(CDate(giftvoucher.expiry_date)) >= AppCore.Utils.dateonly(CDate(invoicedate)) Then
                        Continue For 'so we can have several vouchers
                    Else
                        _error = "Voucher has expired"
                        SetColumnError("voucher_no", _error)
                        Return False
                    End If
                Else
                    _error = "VoucherNo not registered"
                    SetColumnError("voucher_no", _error)
                    Return False
                End If
            Next

            If amount_voucher > VoucherBalance Then
                _error = "Amount more than voucher balance"
                SetColumnError("voucher_no", _error)
                Return False
            End If

        End If

        ' A financer must itself be valid. The tender other than the financed amount must also
        ' cover the financer's required deposit on due; that failure is reported through a column
        ' error with an empty column name.
        If inv_3rdparty_financeno IsNot Nothing Then
            loadInv_3Rdparty_Finance()
            If Not Me.Inv_3Rdparty_Finance.IsValid() Then
                _error = Me.Inv_3Rdparty_Finance.Error
                SetColumnError("inv_3rdparty_financeno", _error)
                Return False
            End If
            Dim req_deposit As Decimal = Me.Inv_3Rdparty_Finance.DepositRequired(Me.due)
            Dim current_deposit As Decimal = amount_tendered - amount_3rdparty_finance

            If req_deposit > current_deposit Then
                SetColumnError("", String.Format("Finance Deposit of {0:n2} Required", req_deposit))
                Return False
            End If

        Else
            ' Without a financer, no financed amount is allowed.
            If amount_3rdparty_finance > 0 Then
                SetColumnError("amount_3rdparty_finance", "3rd Party Financer Required")
                Return False
            End If
        End If

        ' Each hook may veto; a failing hook returns False without setting _error here.
        If Hooks IsNot Nothing Then
            For Each h In Hooks
                If Not h.IsValid(Me) Then Return False
            Next
        End If


        'Check amount tendered, change, cash payments etc.
        If due > 0 Then
            ' On a sale, tender must cover due, so change may not be negative. On a payout, where
            ' due is zero or less, vouchers are refused, and without a customer the payout must
            ' match exactly.
            If change < 0 Then
                _error = "Amount tendered not enough"
                Return False
            End If

        Else
            'PAYOUT
            '"Voucher"
            If amount_voucher <> 0 Then
                _error = "Voucher not allowed in payout"
                Return False
            End If

            If custno Is Nothing Then
                If change <> 0 Then
                    _error = "payout: amount does not equal due"
                    Return False
                End If
            End If

        End If

        ' Change in either direction may not exceed the absolute configured maximum.
        If _ddx.Config.getConfigBool("invoice.change.max.check", True) Then

            If System.Math.Abs(change) > System.Math.Abs(_ddx.Config.getConfigDecimal("invoice.change.max.value")) Then
                _error = String.Format("change: more than allowed ({0:n2})", _ddx.Config.getConfigDecimal("invoice.change.max.value"))
                Return False
            End If
        End If


        ' Non-cash tender, meaning tender minus cash minus on account, may not exceed due.
        If _ddx.Config.getConfigBool("invoice.noncash.limittomaxdue", True) Then

            Dim tender_total_noncash As Decimal = ((amount_tendered - amount_cash) - amount_onaccount)

            If tender_total_noncash > due Then

                _error = "Non cash payment can't be more than due"
                Return False
            End If

        End If

        ' When a credit balance covers the whole due on account, extra tender is refused.
        If _ddx.Config.getConfigBool("invoice.payment.must_use_credit_balance", True) Then
            If amount_onaccount = due AndAlso (amount_tendered > due) Then
                _error = "Payment not allowed when fully covered by credit balance"
                Return False
            End If
        End If

        ' Discount items add their negated inclusive totals to the invoice discount. An invoice of
        ' only discount items is refused, and so is one where the discounts bring a non-zero value
        ' to a total of zero.
        Dim discount_total As Decimal = discount_amount
        Dim n_discount_items As Integer = 0
        For Each d As Inv_Invoice_Detail In Details.asList
            If d.is_grouper Then Continue For
            If d.stockno IsNot Nothing Then
                If d.Stock.is_discount Then
                    discount_total += (d.linetotal_inc * -1)
                    n_discount_items += 1
                End If
            End If
        Next

        ' The count is compared with the lines that are not headings.
        If n_discount_items = DetailsWithoutHeadings.Count Then

            _error = "Can't only sell discount item"
            Return False

        End If


        If discount_total > 0 And totalinc = 0 Then

            _error = "Discount On Total Plus Discount Items Can't Cancel Out Value"
            Return False

        End If


        Return True
    End Function

    Public ReadOnly Property VoucherNumbers() As List(Of String)
        Get
            ' Splits voucher_no on commas without trimming, so spaces stay part of each number. An
            ' empty field gives an empty list.
            If String.IsNullOrEmpty(voucher_no) Then Return New List(Of String)
            Return New List(Of String)(voucher_no.Split(","c))
        End Get

    End Property

    ''' <summary>
    ''' Filled by the voucher_no branch of the PropertyChanged handler and read by isValid.
    ''' </summary>
    Public Property VoucherBalance() As Decimal = 0

    Private _creditav_cache As Decimal? = Nothing
    Private _creditav_cache_custno As Integer = 0
    ''' <summary>
    ''' The credit the customer has left after this invoice's on-account amount. The customer's
    ''' CalcCreditAvailable result, given this invoice's sales order number, is cached per customer
    ''' number. It is refreshed when the customer changes or RefreshCustomer clears it. Without a
    ''' customer, due is returned.
    ''' </summary>
    Public ReadOnly Property CustomerCreditAvailable() As Decimal
        Get
            If custno Is Nothing Then Return due
            If _creditav_cache Is Nothing OrElse _creditav_cache_custno <> custno Then
                'back calculate sales order
                loadCust()
                _creditav_cache = Cust.CalcCreditAvailable(salesorderno)
                _creditav_cache_custno = Cust.custno
            End If
            Return CDec(_creditav_cache - amount_onaccount)
        End Get
    End Property

    ''' <summary>
    ''' The customer's ledger balance, cached in _cache under a key holding the customer number.
    ''' Calc, isValid and UseCustomerCreditBalance treat a negative value as credit available. The
    ''' cache lives until Process clears it.
    ''' </summary>
    Public ReadOnly Property CustomerBalance() As Decimal
        Get
            If custno Is Nothing Then Return 0
            Dim key As String = String.Format("CustomerBalance-{0}", custno)
            If Not _cache.ContainsKey(key) Then
                loadCust()
                _cache(key) = Cust.Balance
            End If
            Return CDec(_cache(key))
        End Get
    End Property


    ''' <summary>
    ''' Called by lines when one of their fields changes. The detail_-prefixed property name reaches
    ''' this class's handler, which recalculates, and listeners are told which line changed.
    ''' </summary>
    Protected Friend Sub DetailChanged(ByVal detailprop As String, ByVal line As Inv_Invoice_Detail)
        PropertyHasChanged("detail_" & detailprop)
        RaiseEvent ItemAddedOrChanged(line)
    End Sub


    ''' <summary>
    ''' Header columns plus a details list of each line's columns, serialized with Newtonsoft.Json.
    ''' </summary>
    Public Function ToJSON() As String
        Dim d As Dictionary(Of String, Object) = _ToDictionary()
        Dim ds As New List(Of Dictionary(Of String, Object))
        For Each det As Inv_Invoice_Detail In Details
            Dim dd As Dictionary(Of String, Object) = det._ToDictionary
            ds.Add(dd)
        Next
        d("details") = ds
        Return Newtonsoft.Json.JsonConvert.SerializeObject(d)
    End Function

    ''' <summary>
    ''' The same dictionary as ToJSON, written with DataContractSerializer. The list-of-dictionaries
    ''' type is passed as a known type so the nested details can be serialized.
    ''' </summary>
    Public Function ToXML() As String
        Dim d As Dictionary(Of String, Object) = _ToDictionary()
        Dim ds As New List(Of Dictionary(Of String, Object))
        For Each det As Inv_Invoice_Detail In Details
            Dim dd As Dictionary(Of String, Object) = det._ToDictionary
            ds.Add(dd)
        Next
        d("details") = ds
        Dim xmlstr As New IO.StringWriter

        Dim xs As New System.Runtime.Serialization.DataContractSerializer(GetType(Dictionary(Of String, Object)), {GetType(List(Of Dictionary(Of String, Object)))})
        Using xw = System.Xml.XmlWriter.Create(xmlstr)
            xs.WriteObject(xw, d)
        End Using
        Return xmlstr.ToString()
    End Function


    ''' <summary>
    ''' Works out how much of each recipe BOM line must be manufactured. Lines are grouped by stock
    ''' item, stock on hand is taken off the group's total, and the rest is handed out. Lines are
    ''' inserted at the front, so the last line on the invoice is served first. Example: lines of 3
    ''' then 4 with 5 in stock leave 2, which goes to the 4 line, and the 3 line gets none.
    ''' </summary>
    Public Sub AssignQuantityToManufacture()
        Dim dproducts As New Dictionary(Of Integer, List(Of Inv_Invoice_Detail))

        For Each drow As Inv_Invoice_Detail In Details
            If drow.stockno Is Nothing Then Continue For
            If Not drow.Stock.recipeitem Then Continue For
            If Not drow.Stock.bom Then Continue For
            If Not dproducts.ContainsKey(CInt(drow.stockno)) Then dproducts(CInt(drow.stockno)) = New List(Of Inv_Invoice_Detail)
            dproducts(CInt(drow.stockno)).Insert(0, drow)
        Next
        Dim qty As Decimal
        Dim qty_remain As Decimal
        Dim firstdetail As Inv_Invoice_Detail

        For Each stockno As Integer In dproducts.Keys
            qty = 0
            For Each drow As Inv_Invoice_Detail In dproducts(stockno)
                qty += drow.quantity
            Next
            firstdetail = dproducts(stockno)(0)
            ' Stock on hand comes from the first entry in the list, which is the last matching
            ' invoice line. Zero or negative stock leaves the whole quantity to make.
            If firstdetail.InStock > 0 Then
                qty_remain = qty - firstdetail.InStock
            Else
                qty_remain = qty
            End If

            'divide remaining qty between children
            For Each drow As Inv_Invoice_Detail In dproducts(stockno)
                ' Each line takes at most its own quantity, and the remainder never goes below
                ' zero.
                drow.AssignedQuantityToManufacture = Math.Min(drow.quantity, qty_remain)
                qty_remain -= drow.AssignedQuantityToManufacture
                If qty_remain < 0 Then qty_remain = 0
            Next

        Next
    End Sub

    ''' <summary>
    ''' Returns detail lines not group lines
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DetailsWithoutHeadings() As List(Of Inv_Invoice_Detail)
        Get
            Dim ar As New List(Of Inv_Invoice_Detail)
            For Each item As Inv_Invoice_Detail In Details
                If item.is_grouper Then Continue For
                ar.Add(item)
            Next
            Return ar
        End Get
    End Property

    ''' <summary>
    ''' Progress messages raised through SetProcessStatus while Process runs.
    ''' </summary>
    Public Event ProcessStatus(ByVal msg As String)
    Public Sub SetProcessStatus(ByVal msg As String)
        RaiseEvent ProcessStatus(msg)
    End Sub

    ''' <summary>
    ''' Posts the invoice. It validates, then refuses an invoice already posted or one whose stock
    ''' groups lack stock, sales or cost of sales accounts. It then picks a context: a new one when
    ''' none is given, the given one as is when UseContextDirectly is True, otherwise a new one
    ''' derived from it. _Process and the hooks run in one save, and stock levels follow per line.
    ''' </summary>
    Public Sub Process(Optional ByVal ctx As MelreDorContext = Nothing, Optional ByVal UseContextDirectly As Boolean = False)

        SetProcessStatus("validating")
        If Not isValid() Then Throw New AppCore.Exceptions.InvalidException(_error, "Invoice")
        If auditno > 0 Then Throw New AppCore.Exceptions.InvalidException("Can't post twice!")
        'grouper check
        For Each ItmWithStock As Inv_Invoice_Detail In DetailsWithoutHeadings
            If ItmWithStock.Stock.Group.accountno_stock Is Nothing Then Throw New AppCore.Exceptions.InvalidException(String.Format("Stock Group {0} - Stock GL Account not set", ItmWithStock.Stock.Group.display_text))
            If ItmWithStock.Stock.Group.accountno_sales Is Nothing Then Throw New AppCore.Exceptions.InvalidException(String.Format("Stock Group {0} - Sales GL Account not set", ItmWithStock.Stock.Group.display_text))
            If ItmWithStock.Stock.Group.accountno_cos Is Nothing Then Throw New AppCore.Exceptions.InvalidException(String.Format("Stock Group {0} - Cost of Sales GL Account not set", ItmWithStock.Stock.Group.display_text))
        Next

        Dim ctxdc As MelreDorContext 'because invoice no will grow, we go this early
        If ctx Is Nothing Then
            ctxdc = Main.newMelreDorContext
        Else
            ' With UseContextDirectly, no BeginSave or EndSave is issued here, so the caller's own
            ' save scope decides the commit.
            If UseContextDirectly Then
                ctxdc = ctx
            Else
                ctxdc = Main.newMelreDorContext(ctx)

            End If
        End If
        Dim rnd As New Random()
        Dim commited As Boolean = False
        Try

            If UseContextDirectly Then
                'Do nothing, as we use the ctx directly anyways
            Else
                ctxdc.BeginSave()
            End If

            SetProcessStatus("Processing")
            _Process(ctxdc)
            SetProcessStatus("Hooks")
            commited = True
            If Hooks IsNot Nothing Then
                For Each hook As InvoiceHook In Hooks
                    ' Hooks run inside the same save as the posting, so their failures roll the
                    ' whole invoice back through the handlers below.
                    hook.InvoiceProcess(ctxdc, Me)
                Next
            End If
            If UseContextDirectly Then
                'Do nothing, as we use the ctx directly anyways
            Else
                ctxdc.EndSave()
            End If

        Catch deadlock As DatabaseDeadlockException

            ' On a deadlock the save is rolled back while the assigned invoice number is kept. The
            ' invoice is forced to insert again and auditno is cleared. After a random wait of 50
            ' to 499 ms, the production runs prepared for recipe lines are cleared and the whole
            ' posting runs again through a new context derived from this one.
            Dim invoiceno_clone As Integer = Me.invoiceno
            ctxdc.RollbackTransaction()
            Me.invoiceno = invoiceno_clone
            Me.__forceInsert = True
            auditno = Nothing
            Console.WriteLine("INV {0}  deadlock - retry", Me.invoiceno)

            System.Threading.Thread.Sleep(rnd.Next(50, 500))
            For Each detail_row As Inv_Invoice_Detail In DetailsWithoutHeadings
                detail_row.ClearRecipeProdRun()
            Next
            Process(ctxdc, False) 'Retry, on deadlock
            Return

        Catch ex As Exception
            AppCore.Utils.PreserveStackTrace(ex)

            ' Any other failure is rolled back the same way, keeping the invoice number and
            ' clearing auditno so the invoice can be processed again. PreserveStackTrace is
            ' applied before the exception is rethrown.
            Dim invoiceno_clone As Integer = Me.invoiceno
            ctxdc.RollbackTransaction()
            Me.invoiceno = invoiceno_clone
            Me.__forceInsert = True
            auditno = Nothing

            'if post to accounts fails delete invoice
            Throw

        End Try

        'Update Stock Levels
        If Not __UpdateStockLevelsAfterProcess Then Return

        SetProcessStatus("Stock Levels")
        Dim stockmngretrycount As Integer = 0
        ' Each line adjusts its stock record's level, in its own save unless the context is used
        ' directly. Sold quantities go out as negative base units, quantity times the unit's
        ' unit_quantity: 2 of a 6-unit pack gives -12. Trade-ins and returns flip the sign to put
        ' stock back. Lot-tracked items adjust per lot.
        For Each detail_row As Inv_Invoice_Detail In DetailsWithoutHeadings
            SetProcessStatus(String.Format("Stock Level {0}", detail_row.StCode))


            Dim success As Boolean = False
            stockmngretrycount = 0
            While Not success
                Try
                    If UseContextDirectly Then
                        'Do nothing, as we use the ctx directly anyways
                    Else
                        'Set BeginSave again, so that the Stock Level And Innate Stock Level Is Calculated
                        ctxdc.BeginSave(True, True)
                    End If


                    detail_row.loadStock()
                    Dim Stock_Item As melredor.Stock.Stmaster = detail_row.Stock
                    ' The stock record is pointed at the posting context before OnInvoice and Save
                    ' use it.
                    Stock_Item._ddx = ctxdc
                    If Stock_Item.is_lot_tracking Then
                        For Each det As Inv_Invoice_Detaillot In detail_row.Lots

                            Dim qty As Decimal = (det.quantity * detail_row.Stock_Unit.unit_quantity) * -1
                            If detail_row.Stock.is_trade_in Or detail_row.is_return Or detail_row.is_tradein Then qty *= -1
                            Stock_Item.OnInvoice(ctxdc, detail_row.sending_warehouseno, qty, det.lotno, invoicedate, detail_row.unitprice_exc, detail_row.is_tradein, salesorderno, jobcardno, True)
                        Next

                    Else
                        Dim qty As Decimal = (detail_row.quantity * detail_row.Stock_Unit.unit_quantity) * -1
                        If detail_row.Stock.is_trade_in Or detail_row.is_return Or detail_row.is_tradein Then qty *= -1
                        Stock_Item.OnInvoice(ctxdc, detail_row.sending_warehouseno, qty, Nothing, invoicedate, detail_row.unitprice_exc, detail_row.is_tradein, salesorderno, jobcardno, True)
                    End If
                    ' Trade-ins record the date bought; every other line records the date sold.
                    If Stock_Item.is_trade_in Or detail_row.is_tradein Then
                        Stock_Item.datebought = invoicedate
                    Else
                        Stock_Item.datesold = invoicedate
                    End If


                    ctxdc.Save(Stock_Item)

                    If UseContextDirectly Then
                        'Do nothing, as we use the ctx directly anyways
                    Else
                        ctxdc.EndSave()
                    End If
                    success = True
                Catch ex_deadlock As DatabaseDeadlockException
                    ' After a deadlock the line is retried after 1100 to 1499 ms. Past 10 retries
                    ' UnableToCalcStockLevels is raised.
                    ctxdc.RollbackTransaction()
                    success = False
                    Dim tmo As Integer = 1000 + AppCore.Utils.GetSharedRandom.Next(100, 500)
                    SetProcessStatus(String.Format("Stock Level {0} conflict - retry #{1}", detail_row.StCode, stockmngretrycount))
                    System.Threading.Thread.Sleep(tmo)
                    stockmngretrycount += 1
                    ' The line is retried until it succeeds; the eleventh deadlock gives up.
                    If stockmngretrycount > 10 Then
                        Throw New UnableToCalcStockLevels(ex_deadlock.Message, ex_deadlock)
                    End If
                Catch ex As Exception

                    ' Other errors roll back and surface as UnableToCalcStockLevels. When saves
                    ' are per line, lines already saved keep their stock updates.
                    ctxdc.RollbackTransaction()
                    Throw New UnableToCalcStockLevels(ex.Message, ex)
                End Try
            End While
        Next

        'linked equipment
        Dim changed_stock As List(Of Integer) = DetailsWithoutHeadings().Where(Function(row) row.stockno IsNot Nothing).Select(Function(row) CType(row.stockno, Integer)).ToList
        ' The stock items on the invoice go to StockChangedHandler, which always refreshes linked
        ' equipment. When salesorder.stock.allocation.afterinvoice is on, it also updates sales
        ' order allocations and stock levels.
        Dim stc As New melredor.Stock.StockChangedHandler
        If ctxdc.Config.getConfigBool("salesorder.stock.allocation.afterinvoice", True) Then
            SetProcessStatus("Allocation")
            stc.UpdateSalesOrders = True
            stc.StockLevelChanged = True
        End If

        stc.UpdateEquipment = True
        stc.Run(ctxdc, changed_stock)

        ' The cached customer balance and the customer's own cache are dropped once posting is
        ' done.
        _cache.Clear()


        If custno IsNot Nothing Then Cust.ClearCache()


    End Sub

    ''' <summary>
    ''' Lets every hook undo its work. Each hook's exceptions are swallowed, so one failing hook
    ''' does not stop the rest.
    ''' </summary>
    Public Sub Cancel()
        If Hooks IsNot Nothing Then
            For Each h As InvoiceHook In Hooks
                Try
                    h.Cancel(Me)
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes every posting record for the invoice into the given context. It assigns an audit
    ''' number and saves the header. It walks each non-heading line to write stock ledger rows and
    ''' serial and gift voucher changes, summing sales, stock, cost and VAT by GL account and VAT
    ''' type. It posts those sums plus loyalty, on-account, finance, customer ledger, tender,
    ''' voucher, rounding and balancing rows, checks the audit, writes the till transaction and
    ''' marks linked documents. The caller owns the outer save.
    ''' </summary>
    Public Sub _Process(ByVal ddx As MelreDorContext)
        Dim local_auditno As Integer 'audit to use (common)
        Dim ctxlocal As MelreDorContext 'local context
        Dim ctxorg As MelreDorContext = ddx 'we need this, as the ctx is swapped with local context
        Dim gl As melredor.GL.Gldetail
        Dim gl_vat As melredor.GL.Gldetail
        Dim gl_acc_cr As Integer
        Dim dbcontrolacc As Integer
        Dim voucher_used_amount_vat As Decimal

        loadBranch()
        loadTaxsystem()
        Dim tax_rate As C_Vattable = Taxsystem.NormalOutput()
        Dim tax_rate_inputvat As C_Vattable = Taxsystem.NormalInput()

        ' Totals are recalculated once more while auditno is still unset, because Calc does
        ' nothing afterwards.
        Calc()

        ' ctxlocal and ctxorg are the same context object, so saves through either name go to one
        ' context. _ddx is pointed at it, so loads done through the invoice use it too.
        ctxlocal = ctxorg
        ctxlocal.BeginSave(False, False, Nothing, Nothing)
        _ddx = ctxlocal


        ' An audit number already present is reused. Process clears auditno after a rollback, so a
        ' retry fetches a new one.
        If auditno Is Nothing Then
            local_auditno = CInt(ctxlocal.getAuditNo())
        Else
            local_auditno = CInt(auditno)
        End If


        auditno = local_auditno
        editdate = Date.Now

        ' The header is saved before the ledger rows that copy its invoiceno, and again near the
        ' end once links and totals are final.
        ctxlocal.Save(Me)

        'local variables
        Dim customer_ref As String = "NotSet"
        ' GL references name the customer code, or the cash customer's name followed by "(cash)",
        ' or else NotSet.
        If Me.custno Is Nothing Then
            If Not String.IsNullOrEmpty(Me.customer_name) Then customer_ref = customer_name & " (cash)"
        Else
            Me.loadCust()
            customer_ref = Me.Cust.dbcode
        End If

        'dictionaries

        'income
        'Key=acc,Value->GLAccClass
        Dim dgl_salesncost_byvat_bygl As New Dictionary(Of Integer, Dictionary(Of Integer, _SalesAndCost)) 'Sales(all revenue)
        ' Revenue is summed per sales account and VAT type. Stock and cost are summed per account,
        ' and stock trade-ins per stock account and VAT type. The three grouper objects collect
        ' returns.
        Dim dgl_cos_bygl As New Dictionary(Of Integer, _SalesAndCost)
        Dim dgl_stock_bygl As New Dictionary(Of Integer, _SalesAndCost)
        Dim dgl_salesncost_byvat_bygl_stock As New Dictionary(Of Integer, Dictionary(Of Integer, _SalesAndCost)) 'stock returns

        Dim gl_sales_returns_exc As New GL.GLGrouperClass
        Dim gl_stock_returns_exc As New GL.GLGrouperClass
        Dim gl_returns_exc As New GL.GLGrouperClass
        Dim gl_balance As Decimal = 0

        Dim vatarray As New Dictionary(Of Integer, C_Vattable) 'prefetched vat

        Dim currency_roe = currency_roe_default

        For Each det As Inv_Invoice_Detail In DetailsWithoutHeadings

            'set stock type
            If det.salesorderdetailno Is Nothing Then
            Else
                ' A line pointing to a sales order line that no longer exists loses that link, so
                ' the later sales order update does not look for it.
                If Not ddx.Exists(Of melredor.Quote.Qu_Sales_Order_Detail)(det.salesorderdetailno.Value) Then
                    det.salesorderdetailno = Nothing
                End If
            End If


            'assemble bom
            If det.Stock.recipeitem AndAlso det.RecipeQuantityToManufacture > 0 Then

                ' Recipe lines with a quantity to manufacture first run their prepared production
                ' run in this same context. The line then takes its cost from the produced stock
                ' for its unit.
                Dim prod_run As melredor.Stock.St_Bom_Production_Run = det.RecipeProdRun
                prod_run.branchno = Me.branchno

                ctxlocal.RecordTiming("---", 0)
                prod_run.Process(ctxlocal, True)
                ctxlocal.RecordTiming("---", 0)
                det.loadStock_Unit()
                det.costprice = prod_run.Stock.CostForValue(det.Stock_Unit, Nothing)
                det.setStock(prod_run.Stock)
            End If
            det.preProcess()


            ' Each VAT type met on a line is kept for the VAT posting, so it need not be loaded
            ' again.
            If det.vattypeno IsNot Nothing Then
                det.loadVattype()
                vatarray(CInt(det.vattypeno)) = det.Vattype
            End If


            ' Lines without their own warehouse use the invoice's warehouse.
            det.sending_warehouseno = AppCore.Utils.coalesce(Of Integer)(det.sending_warehouseno, Me.sending_warehouseno)


            If det.Stock.is_lot_tracking Then

                For Each det_lot As Inv_Invoice_Detaillot In det.Lots

                    Dim stl As New melredor.Stock.Stdetail
                    stl.description = det.description
                    stl.branchno = branchno
                    stl.warehouseno = det.sending_warehouseno
                    stl.projectno = projectno

                    stl.auditno = local_auditno
                    stl.stdate = invoicedate
                    stl.setStock(det.Stock)
                    stl.docrefno = Me.invoiceno
                    stl.module_ = "INV"
                    stl.unitno = det.stock_unitno
                    stl.costprice = Math.Abs(det.costprice)
                    stl.repno = repno
                    stl.vatno = det.vattypeno

                    stl.vatamount = det.vatamount * currency_roe
                    stl.origsellingprice = det.unitprice_exc * currency_roe
                    stl.usereditno = usereditno

                    ' VB's And binds tighter than Or, so this reads as (trade-in with positive
                    ' quantity) or return. Trade-ins bought in and all returns add stock, with a
                    ' debit at the exclusive total; everything else removes stock, with a credit.
                    ' Amounts are converted by the invoice's exchange rate, and cost price is
                    ' stored unsigned.
                    If (det.Stock.is_trade_in Or det.is_tradein) And det.quantity > 0 Or det.is_return Then
                        stl.qty = Math.Abs(det_lot.quantity) 'TRADEIN IS ALWAYS PLUS INVENTORY
                        stl.debit = Math.Abs(det.linetotal_exc * currency_roe)
                        stl.credit = 0
                    Else
                        stl.qty = Math.Abs(det_lot.quantity) * -1 'SALES, OR TRADEIN RETURN IS MINUS
                        stl.debit = 0
                        stl.credit = Math.Abs(det.linetotal_exc) * currency_roe
                    End If

                    stl.lotno = det_lot.lotno
                    If Me.custno IsNot Nothing Then stl.dbcrno = Me.custno.Value
                    stl.reference = Me.orderno
                    ctxlocal.Save(stl)
                Next

            Else

                Dim stl As New melredor.Stock.Stdetail
                stl.description = det.description
                stl.branchno = branchno
                stl.warehouseno = det.sending_warehouseno
                stl.projectno = projectno

                stl.auditno = local_auditno
                stl.stdate = invoicedate
                stl.setStock(det.Stock)
                stl.docrefno = Me.invoiceno
                stl.module_ = "INV"
                stl.unitno = det.stock_unitno
                stl.costprice = Math.Abs(det.costprice)
                stl.repno = repno
                stl.vatno = det.vattypeno
                stl.vatamount = det.vatamount * currency_roe
                stl.origsellingprice = det.unitprice_exc * currency_roe
                stl.usereditno = usereditno
                ' The same direction rule as the lot branch. Consignment is recorded only on rows
                ' for items without lot tracking.
                If (det.Stock.is_trade_in Or det.is_tradein) And det.quantity > 0 Or det.is_return Then
                    stl.qty = Math.Abs(det.quantity) 'TRADEIN IS ALWAYS PLUS INVENTORY
                    stl.debit = Math.Abs(det.linetotal_exc * currency_roe)
                    stl.credit = 0
                Else
                    stl.qty = Math.Abs(det.quantity) * -1 'SALES, OR TRADEIN RETURN IS MINUS
                    stl.debit = 0
                    stl.credit = Math.Abs(det.linetotal_exc) * currency_roe
                End If
                If Me.custno IsNot Nothing Then stl.dbcrno = Me.custno.Value
                stl.reference = Me.orderno
                stl.is_consignment = det.Stock.is_consignment

                ctxlocal.Save(stl)

            End If

            'stock serialised
            For Each sno As Inv_Invoice_Detail_Serial In det.Serials
                ' Serial records are read through the same context. A trade-in notes it in the
                ' memo. A return unlinks the serial from its earlier invoice and sales order and
                ' ties it to this invoice's job card. A sale links the serial to this invoice, job
                ' card and sales order, keeping the previous invoice and credit note numbers in
                ' the memo joined by semicolons.
                Dim sl As melredor.Stock.St_Serial_Number = melredor.Stock.St_Serial_Number.ForSerialAndStockNo(ctxorg, sno.serialno, CInt(det.stockno))

                If (det.Stock.is_trade_in Or det.is_tradein) And det.quantity > 0 Then
                    sl.memo = String.Format("Trade In on invoice#{0}", Me.invoiceno)
                ElseIf det.is_return Then
                    sl.memo = String.Format("Returned on invoice#{0} prev invoice #{1}", Me.invoiceno, sl.invoiceno)
                    sl.invoiceno = Nothing
                    sl.jobcardno = Me.jobcardno
                    sl.salesorderno = Nothing
                Else

                    If sl.invoiceno IsNot Nothing Then
                        Dim memo As New List(Of String)
                        memo.Add(String.Format("prev inv:{0}", sl.invoiceno_NiceID))
                        If sl.creditnoteno IsNot Nothing Then
                            memo.Add(String.Format("prev crn:{0}", sl.creditnoteno_NiceID))
                            sl.creditnoteno = Nothing
                        End If
                        If Not String.IsNullOrEmpty(sl.memo) Then memo.Add(sl.memo)
                        sl.memo = String.Join(";", memo)
                    End If


                    sl.invoiceno = Me.invoiceno
                    sl.jobcardno = Me.jobcardno
                    sl.salesorderno = Me.salesorderno
                    ' When a serial came from a production run of quantity one, every serial of
                    ' that run still without an invoice is linked to this invoice by a direct
                    ' update.
                    If sl.bom_prod_runno IsNot Nothing Then
                        sl.loadBom_Prod_Run()
                        If sl.Bom_Prod_Run.quantity = 1 Then
                            ctxlocal.runSQL("UPDATE ST_SERIAL_NUMBER SET INVOICENO = @invoiceno WHERE BOM_PROD_RUNNO=@bom_prod_runno and invoiceno is null", New With {.bom_prod_runno = sl.bom_prod_runno, .invoiceno = Me.invoiceno})

                        End If
                    End If
                End If
                ctxlocal.Save(sl)
            Next


            'gift vouchers
            If det.Stock.is_giftvoucher Then
                ' Selling a gift voucher records a transaction for the line's inclusive total,
                ' converted by the exchange rate. The voucher's balance is then recalculated and
                ' saved.
                Dim gv As Inv_Gift_Voucher = Inv_Gift_Voucher.FindOrCreate(ctxorg, det.giftvoucherno)
                Dim t As New Inv_Gift_Voucher_Transaction
                t.amount = det.linetotal_inc * currency_roe
                t.setInvoice(Me)
                t.setGiftvoucher(gv)
                ctxlocal.Save(t)

                gv.CalcBalance(ctxlocal)
                ctxlocal.Save(gv)
            End If


            ' Trade-ins of non-stock or service items count against the sales account, with cost
            ' from cost price times quantity. Stock trade-ins are summed per stock account
            ' instead, and there costprice is filled with the converted exclusive total, which the
            ' trade-in posting later debits.
            If (det.Stock.is_trade_in Or det.is_tradein) And det.quantity > 0 Then
                det.loadVattype()
                Dim det_vatno As Integer = CInt(det.vattypeno)
                If det.Stock.nsiitem Or det.Stock.serviceitem Then

                    Dim det_glaccno As Integer = CInt(det.Stock.Group.accountno_sales)
                    If Not dgl_salesncost_byvat_bygl.ContainsKey(det_glaccno) Then
                        dgl_salesncost_byvat_bygl(det_glaccno) = New Dictionary(Of Integer, _SalesAndCost)
                    End If
                    If Not dgl_salesncost_byvat_bygl(det_glaccno).ContainsKey(det_vatno) Then
                        dgl_salesncost_byvat_bygl(det_glaccno)(det_vatno) = New _SalesAndCost
                    End If
                    dgl_salesncost_byvat_bygl(det_glaccno)(det_vatno).linetotal_exc += (det.linetotal_exc * currency_roe)
                    dgl_salesncost_byvat_bygl(det_glaccno)(det_vatno).costprice += (det.costprice * det.quantity)
                    dgl_salesncost_byvat_bygl(det_glaccno)(det_vatno).vatamount += (det.vatamount * currency_roe)

                Else
                    Dim acc As Integer = CInt(det.Stock.Group.accountno_stock)
                    If Not dgl_salesncost_byvat_bygl_stock.ContainsKey(acc) Then
                        dgl_salesncost_byvat_bygl_stock(acc) = New Dictionary(Of Integer, _SalesAndCost)
                    End If
                    If Not dgl_salesncost_byvat_bygl_stock(acc).ContainsKey(det_vatno) Then
                        dgl_salesncost_byvat_bygl_stock(acc)(det_vatno) = New _SalesAndCost
                    End If
                    dgl_salesncost_byvat_bygl_stock(acc)(det_vatno).linetotal_exc += (det.linetotal_exc * currency_roe)
                    dgl_salesncost_byvat_bygl_stock(acc)(det_vatno).costprice += (det.linetotal_exc * currency_roe)
                    dgl_salesncost_byvat_bygl_stock(acc)(det_vatno).vatamount += (det.vatamount * currency_roe)

                End If
            ElseIf det.is_return Then
                ' Returns post the sales value back per sales account and VAT type. For stocked
                ' items, the cost value also goes back into stock and out of cost of sales.
                det.loadVattype()
                Dim det_vatno As Integer = CInt(det.vattypeno)

                Dim det_glaccno As Integer = CInt(det.Stock.Group.accountno_sales)
                gl_sales_returns_exc.Add(det_glaccno, det.linetotal_exc * currency_roe, det_vatno, det.vatamount * currency_roe, Nothing, 0)

                If Not (det.Stock.nsiitem Or det.Stock.serviceitem) Then

                    det_glaccno = CInt(det.Stock.Group.accountno_stock)

                    gl_stock_returns_exc.Add(det_glaccno, (det.costprice * det.quantity), 0, 0, Nothing, 0)

                    det_glaccno = CInt(det.Stock.Group.accountno_cos)
                    gl_returns_exc.Add(det_glaccno, (det.costprice * det.quantity), 0, 0, Nothing, 0)
                End If

            Else
                ' Ordinary sales add revenue per sales account and VAT type. Items that are not
                ' non-stock, service or consignment also add cost per stock account and per
                ' cost-of-sales account. Discount items post nothing here; their effect reaches
                ' the GL through the other lines' discount_on_total.
                If Not det.Stock.is_discount Then
                    Dim det_glaccno As Integer = CInt(det.Stock.Group.accountno_sales)
                    Dim det_vatno As Integer = CInt(det.vattypeno)
                    If Not dgl_salesncost_byvat_bygl.ContainsKey(det_glaccno) Then
                        dgl_salesncost_byvat_bygl(det_glaccno) = New Dictionary(Of Integer, _SalesAndCost)
                    End If
                    If Not dgl_salesncost_byvat_bygl(det_glaccno).ContainsKey(det_vatno) Then
                        dgl_salesncost_byvat_bygl(det_glaccno)(det_vatno) = New _SalesAndCost
                    End If
                    dgl_salesncost_byvat_bygl(det_glaccno)(det_vatno).linetotal_exc += (det.linetotal_exc * currency_roe)
                    ' Costs use the absolute quantity, so negative lines still add positive cost.
                    dgl_salesncost_byvat_bygl(det_glaccno)(det_vatno).costprice += (det.costprice * Math.Abs(det.quantity))
                    dgl_salesncost_byvat_bygl(det_glaccno)(det_vatno).vatamount += (det.vatamount * currency_roe)

                    If det.Stock.nsiitem Or det.Stock.serviceitem Or det.Stock.is_consignment Then
                    Else
                        det_glaccno = CInt(det.Stock.Group.accountno_stock)
                        If Not dgl_stock_bygl.ContainsKey(det_glaccno) Then
                            dgl_stock_bygl(det_glaccno) = New _SalesAndCost
                        End If
                        dgl_stock_bygl(det_glaccno).linetotal_exc += (det.linetotal_exc * currency_roe)
                        dgl_stock_bygl(det_glaccno).costprice += (det.costprice * Math.Abs(det.quantity))
                        dgl_stock_bygl(det_glaccno).vatamount += (det.vatamount * currency_roe)
                    End If



                    If Not (det.Stock.nsiitem Or det.Stock.serviceitem Or det.Stock.is_consignment) Then

                        det_glaccno = CInt(det.Stock.Group.accountno_cos)
                        If Not dgl_cos_bygl.ContainsKey(det_glaccno) Then
                            dgl_cos_bygl(det_glaccno) = New _SalesAndCost
                        End If
                        dgl_cos_bygl(det_glaccno).linetotal_exc += (det.linetotal_exc * currency_roe)
                        dgl_cos_bygl(det_glaccno).costprice += (det.costprice * Math.Abs(det.quantity))
                        dgl_cos_bygl(det_glaccno).vatamount += (det.vatamount * currency_roe)
                    End If
                End If
            End If
            ' A line's share of the invoice discount reduces revenue on its sales account, or on
            ' its stock account when the invoice total is not positive. The VAT on that share is
            ' reduced too, all converted by the exchange rate.
            If det.discount_on_total <> 0 Then
                Dim exc_sales_acc_no As Integer
                If totalinc > 0 Then
                    exc_sales_acc_no = CInt(det.Stock.Group.accountno_sales)
                Else
                    exc_sales_acc_no = CInt(det.Stock.Group.accountno_stock)
                End If
                Dim vatid As Integer = CInt(det.vattypeno)
                If Not dgl_salesncost_byvat_bygl.ContainsKey(exc_sales_acc_no) Then
                    dgl_salesncost_byvat_bygl(exc_sales_acc_no) = New Dictionary(Of Integer, _SalesAndCost)
                End If
                If Not dgl_salesncost_byvat_bygl(exc_sales_acc_no).ContainsKey(vatid) Then
                    dgl_salesncost_byvat_bygl(exc_sales_acc_no)(vatid) = New _SalesAndCost
                End If
                dgl_salesncost_byvat_bygl(exc_sales_acc_no)(vatid).linetotal_exc += (det.discount_on_total * -1) * currency_roe
                dgl_salesncost_byvat_bygl(exc_sales_acc_no)(vatid).vatamount += (det.Vattype.amountFromExclusive(det.discount_on_total, True) * -1) * currency_roe
            End If

        Next
        ' Lines are saved after preProcess and after the link and cost changes above.
        Details.Save(ctxlocal)


        'post income stuff
        Dim totalforvat_tb_1 As Decimal = 0
        ' gl_balance accumulates debit minus credit for every GL row and must end at zero.
        ' dvat_glaccno gathers VAT per VAT type, so each type gets one combined VAT row.
        gl_balance = 0
        Dim dvat_glaccno As New Dictionary(Of Integer, _SalesAndCost)
        For Each acc As Integer In dgl_salesncost_byvat_bygl.Keys
            For Each vatid As Integer In dgl_salesncost_byvat_bygl(acc).Keys
                Dim current_gidx = dgl_salesncost_byvat_bygl(acc)(vatid)
                current_gidx.costprice = AppCore.Utils.SmartRound(current_gidx.costprice, 2)
                current_gidx.vatamount = AppCore.Utils.SmartRound(current_gidx.vatamount, 2)
                current_gidx.linetotal_exc = AppCore.Utils.SmartRound(current_gidx.linetotal_exc, 2)


                ' The row description lists the distinct entries of the bucket's description
                ' collection, joined with commas.
                Dim incitmnamear As String = ""

                'Assemble Gl, add stock dept and gl, and save GL entry
                Dim incitmar As New HashSet(Of String)(dgl_salesncost_byvat_bygl(acc)(vatid).description)
                incitmnamear = Join(incitmar.ToArray, ",")

                gl = New GL.Gldetail
                gl.auditno = local_auditno
                gl.branchno = branchno
                gl.projectno = projectno
                gl.reference = customer_ref
                ' Positive revenue is credited and negative revenue debited. The VAT amount takes
                ' the sign of the side used.
                If current_gidx.linetotal_exc > 0 Then
                    gl.credit = current_gidx.linetotal_exc
                    gl.debit = 0
                Else
                    gl.credit = 0
                    gl.debit = current_gidx.linetotal_exc * -1
                End If

                gl.description = String.Format("Sales {0}", incitmnamear)

                gl.docrefno = Me.invoiceno
                gl.gldate = Me.invoicedate
                gl.module_ = "INV"
                gl.vatno = vatid
                gl.accountno = acc
                gl.usereditno = usereditno
                If gl.credit > gl.debit Then
                    gl.vatamount = current_gidx.vatamount
                Else
                    gl.vatamount = current_gidx.vatamount * -1
                End If

                If Me.custno IsNot Nothing Then
                    gl.dbcrno = CInt(Me.custno)
                End If
                ctxlocal.Save(gl)

                gl_balance += gl.debit - gl.credit
                totalforvat_tb_1 += gl.credit + gl.vatamount

                If current_gidx.vatamount <> 0 Then

                    If Not dvat_glaccno.ContainsKey(vatid) Then dvat_glaccno(vatid) = New _SalesAndCost
                    dvat_glaccno(vatid).linetotal_exc += current_gidx.linetotal_exc
                    dvat_glaccno(vatid).vatamount += gl.vatamount
                End If

            Next
        Next


        'return on sales
        For Each acc As Integer In dgl_salesncost_byvat_bygl_stock.Keys
            ' Stock trade-ins debit the stock account with the summed exclusive value and record
            ' the VAT negated. That negated VAT is added to the VAT totals.
            For Each vatid As Integer In dgl_salesncost_byvat_bygl_stock(acc).Keys
                Dim current_gidx = dgl_salesncost_byvat_bygl_stock(acc)(vatid)
                current_gidx.costprice = AppCore.Utils.SmartRound(current_gidx.costprice, 2)
                current_gidx.vatamount = AppCore.Utils.SmartRound(current_gidx.vatamount, 2)
                current_gidx.linetotal_exc = AppCore.Utils.SmartRound(current_gidx.linetotal_exc, 2)

                gl = New GL.Gldetail
                gl.auditno = local_auditno
                gl.branchno = branchno
                gl.projectno = projectno
                gl.reference = customer_ref
                gl.debit = Math.Abs(current_gidx.costprice)
                gl.credit = 0
                gl.description = "Invoice tradein " & invoiceno
                gl.docrefno = Me.invoiceno
                gl.gldate = Me.invoicedate
                gl.module_ = "INV"
                gl.accountno = acc
                gl.usereditno = usereditno
                gl.vatno = vatid
                gl.vatamount = current_gidx.vatamount * -1
                ctxlocal.Save(gl)
                gl_balance += gl.debit - gl.credit
                If current_gidx.vatamount <> 0 Then
                    If Not dvat_glaccno.ContainsKey(vatid) Then dvat_glaccno(vatid) = New _SalesAndCost
                    dvat_glaccno(vatid).linetotal_exc += current_gidx.linetotal_exc
                    dvat_glaccno(vatid).vatamount += (current_gidx.vatamount * -1)
                End If

            Next
        Next

        'stock returns - increases stock
        For Each gx In gl_stock_returns_exc.costsList
            ' Returned stock goes back in at cost, as a debit to the stock account.
            gx.Amount = AppCore.Utils.SmartRound(gx.Amount, 2)


            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            gl.reference = customer_ref
            gl.debit = Math.Abs(gx.Amount)
            gl.credit = 0
            gl.description = "Invoice return " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.module_ = "INV"
            gl.accountno = gx.GlAccNo
            gl.usereditno = usereditno
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
        Next
        'cost of sales returns - reverses cos
        For Each gx In gl_returns_exc.costsList
            ' The matching cost of sales is credited.
            gx.Amount = AppCore.Utils.SmartRound(gx.Amount, 2)


            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            gl.reference = customer_ref
            gl.debit = 0
            gl.credit = Math.Abs(gx.Amount)
            gl.description = "Invoice return " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.module_ = "INV"
            gl.accountno = gx.GlAccNo
            gl.usereditno = usereditno
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
        Next
        'sales
        For Each gx In gl_sales_returns_exc.costsList
            ' Returned sales credit positive amounts and debit negative ones per account and VAT
            ' type. Their VAT joins the per-type totals.
            gx.Amount = AppCore.Utils.SmartRound(gx.Amount, 2)


            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            gl.reference = customer_ref
            If gx.Amount > 0 Then
                gl.credit = Math.Abs(gx.Amount)
            Else
                gl.debit = Math.Abs(gx.Amount)

            End If
            gl.description = "Invoice Sales return " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.module_ = "INV"
            gl.accountno = gx.GlAccNo
            gl.usereditno = usereditno
            gl.vatno = gx.VatNo
            If gx.Amount > 0 Then
                gl.vatamount = gx.VatAmount
            Else
                gl.vatamount = gx.VatAmount * -1
            End If

            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
            If gl.vatamount <> 0 Then
                If Not dvat_glaccno.ContainsKey(gx.VatNo) Then dvat_glaccno(gx.VatNo) = New _SalesAndCost
                dvat_glaccno(gx.VatNo).linetotal_exc += gx.Amount
                dvat_glaccno(gx.VatNo).vatamount += gl.vatamount
            End If

        Next


        'post vat stuff
        For Each vatid As Integer In dvat_glaccno.Keys
            ' One VAT row per VAT type, for the absolute summed VAT: credited when the summed
            ' exclusive amount is positive, debited otherwise. The account is taken from the VAT
            ' type record. Zero VAT posts nothing.
            Dim datavattyperec As _SalesAndCost = dvat_glaccno(vatid)
            datavattyperec.costprice = AppCore.Utils.SmartRound(datavattyperec.costprice, 2)
            datavattyperec.vatamount = AppCore.Utils.SmartRound(Math.Abs(datavattyperec.vatamount), 2)
            datavattyperec.linetotal_exc = AppCore.Utils.SmartRound(datavattyperec.linetotal_exc, 2)

            If datavattyperec.vatamount = 0 Then Continue For

            gl_vat = New GL.Gldetail
            Dim vt As C_Vattable
            If vatarray.ContainsKey(vatid) Then
                vt = vatarray(vatid)
            Else
                ' VAT types not met on a line are loaded on demand.
                vt = C_Vattable.Load(ctxorg, vatid)
            End If
            gl_vat.accountno = vt(ctxorg)
            gl_vat.auditno = local_auditno
            gl_vat.branchno = branchno
            gl_vat.projectno = projectno
            gl_vat.reference = customer_ref
            If datavattyperec.linetotal_exc > 0 Then
                gl_vat.credit = datavattyperec.vatamount
                gl_vat.debit = 0
                totalforvat_tb_1 += datavattyperec.vatamount
            Else
                gl_vat.credit = 0
                gl_vat.debit = datavattyperec.vatamount
                totalforvat_tb_1 -= datavattyperec.vatamount
            End If
            gl_vat.description = "VAT on invoice"
            gl_vat.docrefno = Me.invoiceno
            gl_vat.gldate = Me.invoicedate
            gl_vat.module_ = "INV"
            gl_vat.usereditno = usereditno
            ctxlocal.Save(gl_vat)
            gl_balance += gl_vat.debit - gl_vat.credit

        Next

        ' Stock accounts are credited with the cost of the stock sold, rounded to cents.
        For Each acc As Integer In dgl_stock_bygl.Keys
            Dim datarec As _SalesAndCost = dgl_stock_bygl(acc)
            datarec.costprice = AppCore.Utils.SmartRound(datarec.costprice, 2)


            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            gl.reference = customer_ref
            gl.credit = Math.Abs(datarec.costprice)
            gl.debit = 0
            gl.description = "Invoice stock" & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.module_ = "INV"
            gl.accountno = acc
            gl.usereditno = usereditno
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
        Next

        ' Cost of sales accounts are debited with the same cost.
        For Each acc As Integer In dgl_cos_bygl.Keys
            Dim datarec As _SalesAndCost = dgl_cos_bygl(acc)
            datarec.costprice = AppCore.Utils.SmartRound(datarec.costprice, 2)


            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            gl.reference = customer_ref
            gl.credit = 0
            gl.debit = Math.Abs(datarec.costprice)
            gl.description = "Invoice cos" & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.module_ = "INV"
            gl.accountno = acc
            gl.usereditno = usereditno
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
        Next
        ' Customers with a loyalty card type earn points on this invoice's exclusive total,
        ' converted by the exchange rate. Their points total is then updated and the customer
        ' saved.
        loadCust()
        'add points for both invoice and cancellation if the amount of loyalty is reduced
        If custno IsNot Nothing Then
            If Cust.loyaltycard_typeno IsNot Nothing Then
                Dim ld As New melredor.Customer.Db_Loyaltycard_Detail
                ld._ddx = Me._ddx
                ld.customerno = Me.custno
                ld.auditno = Me.auditno
                ld.datum = Me.invoicedate
                ld.edit_userno = Me.usereditno
                ld.repno = Me.repno
                ld.invoice_amount = Me.totalex * currency_roe
                ld.invoiceno = Me.invoiceno
                ld.edit_date = Me.editdate
                ld.CalcPoints()
                ctxlocal.Save(ld)
                Cust.UpdateLoyaltyPoints(ctxorg)
                ctxlocal.Save(Cust)
            End If
        End If

        ' Redeemed points are recorded as negative points. The redeemed currency is split into VAT
        ' at the normal input rate, rounded down to the cent, and the rest: at a rate of 0.15, 115
        ' gives 15.00 VAT and 100 net. Both parts are debited, to gl.acc.loyalty and
        ' gl.acc.vat.input. The customer ledger gets an allocated credit for the full amount.
        If amount_loyalty_points > 0 Then
            Dim ld2 As New melredor.Customer.Db_Loyaltycard_Detail
            ld2._ddx = Me._ddx
            ld2.customerno = Me.custno
            ld2.auditno = Me.auditno
            ld2.datum = Me.invoicedate
            ld2.edit_userno = Me.usereditno
            ld2.repno = Me.repno
            ld2.invoice_amount = Me.totalex * currency_roe
            ld2.invoiceno = Me.invoiceno
            ld2.edit_date = Me.editdate
            ld2.points = amount_loyalty_points * -1
            ctxlocal.Save(ld2)
            Cust.UpdateLoyaltyPoints(ctxorg)
            ctxlocal.Save(Cust)

            Dim loyalty_currency As Decimal = Math.Abs(amount_loyalty_currency * currency_roe)

            Dim loyalty_vat As Decimal = ((loyalty_currency * tax_rate_inputvat.rate) / (1 + tax_rate_inputvat.rate))
            loyalty_vat = Math.Floor(loyalty_vat * 100) / 100
            loyalty_currency -= loyalty_vat
            loyalty_currency = AppCore.Utils.SmartRound(loyalty_currency, 2)
            Dim acc_in As Integer = _ddx.Config.getConfigInt("gl.acc.loyalty")
            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            gl.credit = 0
            gl.debit = loyalty_currency
            gl.description = "Points Redeemed on Invoice " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.nota = Me.note
            gl.module_ = "INV"

            gl.accountno = acc_in

            gl.usereditno = usereditno
            gl.reference = Cust.dbcode
            gl.dbcrno = CInt(custno)
            gl.vatamount = loyalty_vat * -1
            gl.vatno = tax_rate_inputvat.vatno
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit

            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            gl.credit = 0
            gl.debit = loyalty_vat
            gl.description = "Vat on Points Redeemed on Invoice " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.nota = Me.note
            gl.module_ = "INV"
            gl.accountno = _ddx.Config.getConfigInt("gl.acc.vat.input")
            gl.usereditno = usereditno
            gl.reference = Cust.dbcode
            gl.dbcrno = CInt(custno)
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit

            Dim dtl As New melredor.Customer.Dbdetail
            dtl._ddx = ctxlocal
            dtl.dbdate = invoicedate
            dtl.custno = custno
            dtl.auditno = local_auditno
            dtl.docrefno = Me.invoiceno
            dtl.description = Me.note
            dtl.module_ = "INV"
            dtl.debit = 0
            dtl.credit = Math.Abs(amount_loyalty_currency * currency_roe)
            dtl.allocations = Math.Abs(amount_loyalty_currency * currency_roe)
            dtl.allocationnote = "Loyalty Points Redeemed"
            dtl.nota = Me.note
            dtl.empno = repno
            dtl.clerkno = usereditno
            dtl.orderno = orderno
            dtl.branchno = branchno
            dtl.usereditno = usereditno
            dtl.serverno = serverno
            dtl.editdate = Date.Now
            dtl.projectno = projectno
            ctxlocal.Save(dtl)
        End If


        'post customer on account
        If amount_onaccount <> 0 Then
            ' On-account amounts debit the debtor control account, or credit it when negative,
            ' referenced to the customer.
            dbcontrolacc = _ddx.Config.getConfigInt("gl.acc.dbcontrol")

            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            If amount_onaccount > 0 Then
                gl.credit = 0
                gl.debit = AppCore.Utils.SmartRound(Math.Abs(amount_onaccount * currency_roe), 2)
            Else
                gl.credit = AppCore.Utils.SmartRound(Math.Abs(amount_onaccount * currency_roe), 2)
                gl.debit = 0
            End If
            gl.description = "Invoice " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.nota = Me.note
            gl.module_ = "INV"
            gl.accountno = dbcontrolacc

            gl.usereditno = usereditno
            If custno IsNot Nothing Then
                loadCust()
                gl.reference = Cust.dbcode
            End If
            gl.dbcrno = CInt(custno)
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
        End If

        ' Financed amounts are debited to the debtor control account against the financer's
        ' customer number. They are also recorded as a fully allocated debit on the financer's
        ' customer ledger, with __LoadingMode switched on around the allocations assignment.
        If amount_3rdparty_finance > 0 Then
            dbcontrolacc = _ddx.Config.getConfigInt("gl.acc.dbcontrol")

            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            If amount_3rdparty_finance > 0 Then
                gl.credit = 0
                gl.debit = AppCore.Utils.SmartRound(Math.Abs(amount_3rdparty_finance * currency_roe), 2)
            Else
                gl.credit = AppCore.Utils.SmartRound(Math.Abs(amount_3rdparty_finance * currency_roe), 2)
                gl.debit = 0
            End If
            gl.description = "Finance for Invoice " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.nota = Me.note
            gl.module_ = "INV"
            gl.accountno = dbcontrolacc
            gl.usereditno = usereditno
            gl.dbcrno = CInt(Inv_3Rdparty_Finance.finance_customerno)
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit

            Dim dbd_finance = New melredor.Customer.Dbdetail()

            'RECEIPT CUSTOMER  
            dbd_finance.dbdate = Me.invoicedate

            dbd_finance.custno = Inv_3Rdparty_Finance.finance_customerno

            dbd_finance.auditno = local_auditno
            dbd_finance.docrefno = Me.invoiceno
            dbd_finance.description = Me.note
            dbd_finance.module_ = "INV"
            If amount_3rdparty_finance > 0 Then
                dbd_finance.credit = 0
                dbd_finance.debit = AppCore.Utils.SmartRound(Math.Abs(amount_3rdparty_finance * currency_roe), 2)
                dbd_finance.__LoadingMode = True
                dbd_finance.allocations = dbd_finance.debit
                dbd_finance.__LoadingMode = False
            Else
                dbd_finance.credit = AppCore.Utils.SmartRound(Math.Abs(amount_3rdparty_finance * currency_roe), 2)
                dbd_finance.debit = 0
            End If

            dbd_finance.nota = Me.note
            dbd_finance.empno = Me.repno
            dbd_finance.clerkno = Me.usereditno
            dbd_finance.orderno = Me.orderno

            dbd_finance.branchno = Me.branchno
            dbd_finance.projectno = Me.projectno

            dbd_finance.usereditno = Me.usereditno
            dbd_finance.serverno = Me.serverno
            dbd_finance.editdate = Date.Now
            dbd_finance.allocationnote = ""
            ctxlocal.Save(dbd_finance)

            ' The financer's fee on the financed amount is credited to the financer's control
            ' entry. The fee account is debited net of VAT, and the VAT is debited to the fee
            ' tax's account when a fee tax exists. A negative fee reverses every side. A matching
            ' allocated credit goes to the financer's customer ledger.
            Dim det_finance_fee As Decimal = Inv_3Rdparty_Finance.FeeAmount(amount_3rdparty_finance)
            Dim excl_finance_fee As Decimal = det_finance_fee
            Dim det_finance_fee_vat As Decimal = 0
            If Inv_3Rdparty_Finance.fee_taxno IsNot Nothing Then
                det_finance_fee_vat = Inv_3Rdparty_Finance.Fee_Tax.amountFromInclusive(det_finance_fee)
                excl_finance_fee = Inv_3Rdparty_Finance.Fee_Tax.ExclusiveFromInclusive(det_finance_fee, True)
            End If

            If det_finance_fee <> 0 Then


                gl = New GL.Gldetail
                gl.auditno = local_auditno
                gl.branchno = branchno
                gl.projectno = projectno
                If det_finance_fee > 0 Then
                    gl.credit = AppCore.Utils.SmartRound(Math.Abs(det_finance_fee * currency_roe), 2)
                    gl.debit = 0
                Else
                    gl.credit = 0
                    gl.debit = AppCore.Utils.SmartRound(Math.Abs(det_finance_fee * currency_roe), 2)
                End If
                gl.description = "Finance Fee  " & invoiceno
                gl.docrefno = Me.invoiceno
                gl.gldate = Me.invoicedate
                gl.nota = Me.note
                gl.module_ = "INV"
                gl.accountno = dbcontrolacc

                gl.usereditno = usereditno
                gl.dbcrno = CInt(Inv_3Rdparty_Finance.finance_customerno)
                ctxlocal.Save(gl)
                gl_balance += gl.debit - gl.credit

                gl = New GL.Gldetail

                gl.accountno = Inv_3Rdparty_Finance.fee_glaccno
                gl.auditno = local_auditno
                gl.branchno = branchno
                gl.projectno = projectno
                gl.vatno = Inv_3Rdparty_Finance.fee_taxno
                If det_finance_fee > 0 Then
                    gl.credit = 0
                    gl.debit = AppCore.Utils.SmartRound(Math.Abs(excl_finance_fee * currency_roe), 2)
                    gl.vatamount = det_finance_fee_vat * -1
                Else
                    gl.credit = AppCore.Utils.SmartRound(Math.Abs(excl_finance_fee * currency_roe), 2)
                    gl.debit = 0
                    gl.vatamount = det_finance_fee_vat
                End If
                gl.description = "Finance Fee  " & invoiceno
                gl.docrefno = Me.invoiceno
                gl.gldate = Me.invoicedate
                gl.nota = Me.note
                gl.module_ = "INV"


                gl.usereditno = usereditno
                gl.dbcrno = CInt(Inv_3Rdparty_Finance.finance_customerno)
                ctxlocal.Save(gl)
                gl_balance += gl.debit - gl.credit

                If det_finance_fee_vat <> 0 Then
                    gl = New GL.Gldetail
                    gl.auditno = local_auditno
                    gl.branchno = branchno
                    gl.projectno = projectno
                    If det_finance_fee > 0 Then
                        gl.credit = 0
                        gl.debit = AppCore.Utils.SmartRound(Math.Abs(det_finance_fee_vat * currency_roe), 2)
                    Else
                        gl.credit = AppCore.Utils.SmartRound(Math.Abs(det_finance_fee_vat * currency_roe), 2)
                        gl.debit = 0
                    End If
                    gl.description = "Finance Fee VAT " & invoiceno
                    gl.docrefno = Me.invoiceno
                    gl.gldate = Me.invoicedate
                    gl.nota = Me.note
                    gl.module_ = "INV"
                    gl.accountno = Inv_3Rdparty_Finance.Fee_Tax(ctxorg)
                    gl.usereditno = usereditno
                    gl.dbcrno = CInt(Inv_3Rdparty_Finance.finance_customerno)
                    ctxlocal.Save(gl)
                    gl_balance += gl.debit - gl.credit
                End If

                dbd_finance = New melredor.Customer.Dbdetail()

                'RECEIPT CUSTOMER  
                dbd_finance.dbdate = Me.invoicedate

                dbd_finance.custno = Inv_3Rdparty_Finance.finance_customerno

                dbd_finance.auditno = local_auditno
                dbd_finance.docrefno = Me.invoiceno
                dbd_finance.description = Me.note
                dbd_finance.module_ = "INV"
                If det_finance_fee > 0 Then
                    dbd_finance.credit = AppCore.Utils.SmartRound(Math.Abs(det_finance_fee * currency_roe), 2)
                    dbd_finance.debit = 0
                    dbd_finance.__LoadingMode = True
                    dbd_finance.allocations = dbd_finance.credit
                    dbd_finance.__LoadingMode = False
                Else
                    dbd_finance.credit = 0
                    dbd_finance.debit = AppCore.Utils.SmartRound(Math.Abs(det_finance_fee * currency_roe), 2)
                End If

                dbd_finance.nota = Me.note
                dbd_finance.empno = Me.repno
                dbd_finance.clerkno = Me.usereditno
                dbd_finance.orderno = Me.orderno

                dbd_finance.branchno = Me.branchno
                dbd_finance.projectno = Me.projectno

                dbd_finance.usereditno = Me.usereditno
                dbd_finance.serverno = Me.serverno
                dbd_finance.editdate = Date.Now
                dbd_finance.allocationnote = ""
                ctxlocal.Save(dbd_finance)
            End If

        End If


        '	FROM MASTER	TO CASHETC	TO DBCONTROL	TO DBDETAIL
        '	----------------------------------------------------------------
        '	CASH SALE			√					 CASH SALE
        '	ON ACCOUNT	√							√							√
        '	DEPOSIT		√		√					√		    √	
        '	ON ACC&DEPOSITS		√		√		


        If invoicetype = "C" Then

        ElseIf invoicetype = "A" Then
            ' Type A invoices debit the paying customer's ledger, using paidbyno when it is set,
            ' with due plus any deposit counted on the invoice. The part not left on account is
            ' marked allocated: due 115 with 100 on account allocates 15. Payouts credit instead.
            ' Type C adds no row here.
            Dim dbd = New melredor.Customer.Dbdetail()
            'RECEIPT CUSTOMER
            dbd.dbdate = invoicedate
            If paidbyno Is Nothing Then

                If isloadedCust() Then
                    dbd.setCust(Me.Cust)
                Else
                    dbd.custno = Me.custno
                End If

            Else
                dbd.custno = paidbyno
                dbd.reference = Me.Cust.dbcode
            End If
            dbd.auditno = local_auditno
            dbd.docrefno = Me.invoiceno
            dbd.description = Me.note
            dbd.module_ = "INV"
            If due > 0 Then
                dbd.debit = Math.Abs(due + deposit_on_invoice) * currency_roe
                dbd.credit = 0

                dbd.__LoadingMode = True
                dbd.allocations = Math.Min(due - amount_onaccount, due) * currency_roe
                dbd.__LoadingMode = False
            Else
                dbd.debit = 0
                dbd.credit = Math.Abs(due + deposit_on_invoice) * currency_roe
            End If

            dbd.nota = Me.note
            dbd.empno = Me.repno
            dbd.clerkno = Me.usereditno
            dbd.orderno = Me.orderno

            dbd.branchno = Me.branchno
            dbd.projectno = Me.projectno

            dbd.usereditno = Me.usereditno
            dbd.serverno = Me.serverno
            dbd.editdate = Date.Now
            dbd.allocationnote = ""
            ctxlocal.Save(dbd)

        End If

        ' Tender posted to cash control is cash, cheque, card and other, minus change. Direct bank
        ' is kept apart and posted to the bank account. Both are converted and rounded to cents.
        Dim tendertotal As Decimal = 0
        tendertotal += amount_cash
        tendertotal += amount_cheque
        tendertotal += amount_creditcard
        tendertotal += amount_debitcard
        tendertotal += amount_other
        tendertotal -= change

        'bank is only used if deposit is selected
        Dim tenderbanktotal As Decimal = 0
        tenderbanktotal += amount_directbank
        tendertotal = AppCore.Utils.SmartRound(tendertotal * currency_roe, 2)
        tenderbanktotal = AppCore.Utils.SmartRound(tenderbanktotal * currency_roe, 2)


        ' Vouchers are consumed in the listed order, each up to its balance. Promotional voucher
        ' value is kept apart for its own GL treatment; other voucher value counts as ordinary
        ' tender.
        Dim voucher_used_amount As Decimal = 0
        If amount_voucher > 0 Then
            Dim voucher_left As Decimal = amount_voucher
            For Each vouchernumber As String In VoucherNumbers
                Dim gv As Inv_Gift_Voucher = Inv_Gift_Voucher.FindOrCreate(ctxorg, vouchernumber)
                Dim voucher_part As Decimal = Math.Min(voucher_left, gv.balance)
                voucher_left -= voucher_part
                If gv.is_promotional Then
                    voucher_used_amount += (voucher_part * currency_roe)
                Else
                    tendertotal += voucher_part * currency_roe
                End If
            Next
        End If

        ' Payouts negate the tender totals, so the postings below credit rather than debit.
        If due < 0 Then
            tendertotal *= -1
            tenderbanktotal *= -1
            voucher_used_amount *= -1

        End If

        ' dbcontrol_total is everything received against the invoice. For type A it becomes the
        ' customer payment row.
        Dim dbcontrol_total As Decimal = tendertotal + tenderbanktotal + voucher_used_amount + (amount_3rdparty_finance * currency_roe)

        'VOUCHER,GIFT
        'open voucher's only, voucher has an effect of vat in these cases, but gift vouchers(sold without vat), don't have vat effect
        'and pay for items that cost vat to sell without further effect
        If voucher_used_amount = 0 Then
        ElseIf ctxorg.Config.getConfigInt("gl.acc.promovoucher") = 0 Then
            ' Promotional vouchers post to gl.acc.promovoucher when configured, otherwise to sales
            ' or to stock depending on sign.
            If voucher_used_amount > 0 Then gl_acc_cr = _ddx.Config.getConfigInt("gl.acc.sales")
            If voucher_used_amount < 0 Then gl_acc_cr = _ddx.Config.getConfigInt("gl.acc.stock")
        Else
            gl_acc_cr = ctxorg.Config.getConfigInt("gl.acc.promovoucher")
        End If

        If voucher_used_amount = 0 Then
        ElseIf taxtotal = 0 Then
        Else ' only apply this if vat is involved
            ' When the invoice carries tax, the VAT inside the promotional amount at the normal
            ' output rate is posted to the VAT account, as a debit when positive.
            voucher_used_amount_vat = tax_rate.amountFromInclusive(voucher_used_amount)
            voucher_used_amount_vat = AppCore.Utils.SmartRound(voucher_used_amount_vat, 2)
            If voucher_used_amount_vat = 0 Then
            Else

                gl_vat = New GL.Gldetail
                gl_vat.accountno = tax_rate(ctxorg)
                gl_vat.auditno = local_auditno
                gl_vat.branchno = branchno
                gl_vat.projectno = projectno

                If voucher_used_amount_vat > 0 Then
                    gl_vat.credit = 0
                    gl_vat.debit = Math.Abs(voucher_used_amount_vat)
                Else
                    gl_vat.credit = Math.Abs(voucher_used_amount_vat)
                    gl_vat.debit = 0
                End If
                gl_vat.description = "VAT effect of Promo Voucher Redeem"
                gl_vat.docrefno = Me.invoiceno
                gl_vat.reference = "promo voucher"
                gl_vat.gldate = Me.invoicedate

                gl_vat.module_ = "INV"

                gl_vat.usereditno = usereditno
                ctxlocal.Save(gl_vat)
                gl_balance += gl_vat.debit - gl_vat.credit
            End If
        End If

        If voucher_used_amount <> 0 Then
            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno

            ' The promotional row holds the amount net of that VAT. The VAT is recorded on the row
            ' only when the invoice is not a payout.
            If (voucher_used_amount - voucher_used_amount_vat) > 0 Then
                gl.debit = Math.Abs(voucher_used_amount - voucher_used_amount_vat)
            Else
                gl.credit = Math.Abs(voucher_used_amount - voucher_used_amount_vat)
            End If
            gl.description = String.Format("Promo Voucher Redeem - {0}", voucher_no)
            gl.docrefno = Me.invoiceno
            gl.reference = "promo voucher"
            gl.gldate = Me.invoicedate
            gl.nota = Me.note
            gl.module_ = "INV"

            gl.accountno = gl_acc_cr
            gl.usereditno = usereditno

            If due < 0 Then

            Else
                If voucher_used_amount_vat = 0 Then
                Else
                    If gl.debit > gl.credit Then
                        gl.vatamount = voucher_used_amount_vat * -1
                    Else
                        gl.vatamount = voucher_used_amount_vat
                    End If
                    gl.vatno = tax_rate.vatno
                End If
            End If

            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
        End If


        'CASH
        If tendertotal <> 0 Then
            ' Cash-like tender debits gl.acc.cashcontrol, or credits it on a payout.
            dbcontrolacc = _ddx.Config.getConfigInt("gl.acc.cashcontrol")

            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            If tendertotal > 0 Then
                gl.debit = tendertotal
            Else
                gl.credit = Math.Abs(tendertotal)
            End If
            gl.description = "Invoice " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.nota = Me.note
            gl.module_ = "INV"
            gl.accountno = dbcontrolacc


            gl.usereditno = usereditno
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
        End If

        'BANK - ONLY USED IF DEPOSIT IS USED
        If tenderbanktotal <> 0 Then

            ' Direct bank tender uses the invoice's bank GL account, set by Init from config, and
            ' falls back to gl.acc.bank.
            dbcontrolacc = If(directbank_bankglaccno IsNot Nothing, CInt(directbank_bankglaccno), _ddx.Config.getConfigInt("gl.acc.bank"))

            gl = New GL.Gldetail
            gl.auditno = local_auditno
            gl.branchno = branchno
            gl.projectno = projectno
            If tenderbanktotal > 0 Then
                gl.debit = tenderbanktotal
            Else
                gl.credit = Math.Abs(tenderbanktotal)
            End If
            gl.description = "Invoice " & invoiceno
            gl.docrefno = Me.invoiceno
            gl.gldate = Me.invoicedate
            gl.nota = Me.note
            gl.module_ = "INV"
            gl.accountno = dbcontrolacc
            gl.usereditno = usereditno
            gl.reference = customer_ref
            ctxlocal.Save(gl)
            gl_balance += gl.debit - gl.credit
        End If

        'custometer tendertotal
        If dbcontrol_total <> 0 AndAlso invoicetype = "A" Then

            ' For type A, everything received is credited to the paying customer's ledger as an
            ' INVPAY row. With linked allocation, the row is tied to the invoice's INV ledger row
            ' for the full amount.
            Dim dbd = New melredor.Customer.Dbdetail()
            dbd._ddx = ctxlocal
            dbd.dbdate = invoicedate
            If paidbyno Is Nothing Then
                dbd.custno = Me.custno
            Else
                dbd.custno = paidbyno
                dbd.reference = Me.Cust.dbcode
            End If
            dbd.auditno = local_auditno
            dbd.docrefno = Me.invoiceno
            If Me.is_amount_not_on_account_depost Then
                dbd.description = String.Format("Deposit on invoice {0}", Me.invoiceno)
            End If
            dbd.module_ = "INVPAY"
            If dbcontrol_total > 0 Then
                dbd.debit = 0
                dbd.credit = dbcontrol_total
            Else
                dbd.debit = Math.Abs(dbcontrol_total)
                dbd.credit = 0
            End If
            If Me.is_amount_not_on_account_depost Then
                dbd.allocationnote = String.Format("Deposit on invoice {0}", Me.invoiceno)
            Else
                dbd.allocationnote = String.Format("Invoice #{0} Payment", Me.invoiceno)
            End If


            dbd.nota = Me.note
            dbd.empno = Me.repno
            dbd.clerkno = Me.usereditno
            dbd.orderno = Me.orderno

            dbd.branchno = Me.branchno
            dbd.usereditno = Me.usereditno
            dbd.serverno = Me.serverno
            dbd.editdate = Date.Now
            dbd.projectno = Me.projectno
            ctxlocal.Save(dbd)

            If Cust.allocation_type = melredor.Customer.CustomerAllocationTypes.Linked Then
                Dim dbd_inv As melredor.Customer.Dbdetail = melredor.Customer.Dbdetail.Find(ctxorg, "INV", Me.invoiceno)
                If dbd_inv IsNot Nothing Then
                    Dim alloc As New melredor.Customer.Dbdetaillinkedallocation
                    alloc.debit_detailno = dbd_inv.dbdetailno
                    alloc.credit_detailno = dbd.dbdetailno
                    alloc.custno = custno
                    alloc.allocation_debit = Math.Abs(dbcontrol_total)
                    alloc.allocation_credit = Math.Abs(dbcontrol_total)
                    alloc.reason = dbd.allocationnote
                    ctxorg.Save(alloc)
                End If

            End If

        End If


        'for each voucher, calc locally - create gift voucher with voucherno
        If amount_voucher > 0 Then
            ' Each used voucher gets a negative transaction for the part taken, in the same order
            ' and limits as the tender split above. Its balance is then recalculated.
            Dim voucher_balance As Decimal = amount_voucher
            For Each vouchernumber As String In VoucherNumbers
                Dim giftvoucher As Inv_Gift_Voucher = Inv_Gift_Voucher.FindOrCreate(ctxorg, vouchernumber)
                Dim voucher_take As Decimal = Math.Min(voucher_balance, giftvoucher.balance)
                Dim t As New Inv_Gift_Voucher_Transaction
                t.amount = (voucher_take * -1) * currency_roe
                t.setInvoice(Me)
                t.setGiftvoucher(giftvoucher)
                ctxlocal.Save(t)

                giftvoucher.CalcBalance(ctxlocal)
                ctxlocal.Save(giftvoucher)
                voucher_balance -= voucher_take
            Next
        End If

        ' Posts an adjustment amount to sales, or to stock when the invoice total is not positive.
        ' When the invoice has tax, VAT at the normal output rate is split out. It throws if its
        ' own rows differ from the amount by more than 0.05. Each row it saves also moves
        ' gl_balance.
        Dim gl2 = Sub(ErrataAmt As Decimal, descr As String)
                      ErrataAmt = AppCore.Utils.SmartRound(ErrataAmt, 2)
                      If ErrataAmt = 0 Then Return
                      Dim c_vat As Decimal
                      c_vat = 0
                      If totalinc > 0 Then
                          gl_acc_cr = _ddx.Config.getConfigInt("gl.acc.sales")
                      Else
                          gl_acc_cr = _ddx.Config.getConfigInt("gl.acc.stock")
                      End If
                      Dim tb As Decimal = 0 'running total for vat control account
                      If taxtotal = 0 Then
                      Else ' only apply this if vat is involved
                          c_vat = tax_rate.amountFromInclusive(ErrataAmt)
                          c_vat = AppCore.Utils.SmartRound(c_vat, 2)
                          If c_vat = 0 Then
                          Else

                              gl_vat = New GL.Gldetail
                              gl_vat.accountno = tax_rate(ctxorg)
                              gl_vat.auditno = local_auditno
                              gl_vat.branchno = branchno
                              gl_vat.projectno = projectno
                              If c_vat > 0 Then
                                  gl_vat.credit = AppCore.Utils.SmartRound(Math.Abs(c_vat), 2)
                                  gl_vat.debit = 0
                              Else
                                  gl_vat.credit = 0
                                  gl_vat.debit = AppCore.Utils.SmartRound(Math.Abs(c_vat), 2)
                              End If
                              gl_vat.description = String.Format("VAT of {0}", descr)
                              gl_vat.docrefno = Me.invoiceno
                              gl_vat.gldate = Me.invoicedate
                              gl_vat.module_ = "INV"

                              gl_vat.usereditno = usereditno
                              ctxlocal.Save(gl_vat)
                              tb += gl_vat.credit - gl_vat.debit
                              gl_balance += gl_vat.debit - gl_vat.credit
                          End If
                      End If

                      gl = New GL.Gldetail
                      gl.auditno = local_auditno
                      gl.branchno = branchno
                      gl.projectno = projectno
                      If ErrataAmt > 0 Then
                          gl.credit = AppCore.Utils.SmartRound(ErrataAmt - c_vat, 2)
                      Else
                          gl.debit = AppCore.Utils.SmartRound(Math.Abs(ErrataAmt) + c_vat, 2)
                      End If
                      gl.description = String.Format("Adjustment For {0}", descr)
                      gl.docrefno = Me.invoiceno
                      gl.gldate = Me.invoicedate
                      gl.nota = Me.note
                      gl.module_ = "INV"
                      gl.accountno = gl_acc_cr

                      gl.usereditno = usereditno

                      If due < 0 Then

                      Else
                          If c_vat = 0 Then
                          Else

                              gl.vatamount = AppCore.Utils.SmartRound(c_vat, 2)
                              gl.vatno = tax_rate.vatno
                          End If
                      End If
                      tb += gl.credit - gl.debit

                      Dim tb_check As Decimal = (tb - ErrataAmt)
                      If Math.Abs(tb_check) > 0.05 Then Throw New InvalidBizException(String.Format("{0} entry failed to balance", descr))
                      ctxlocal.Save(gl)
                      gl_balance += gl.debit - gl.credit
                  End Sub

        ' The rounding from Calc is posted first, converted by the exchange rate.
        gl2.Invoke((rounding * currency_roe), "Rounding")

        ' A non-zero leftover below half a cent cannot be posted at two decimals, so it stops the
        ' posting. A leftover above 1 is refused rather than balanced. Otherwise the balancing
        ' call posts it: a gl_balance of 0.02 with no tax is credited to sales and brings the
        ' balance to zero.
        If Math.Abs(gl_balance) > 0 And Convert.ToDouble(Math.Abs(gl_balance)) < 0.005 Then Throw New InvalidBizException("Rounding Truncation Error")


        If Math.Abs(gl_balance) > 1 Then
            Throw New InvalidBizException(String.Format("Balancing ({0:n2}) more than threshold", gl_balance))
        End If
        gl2.Invoke(gl_balance, "Balancing")

        If gl_balance <> 0 Then
            Throw New InvalidBizException(String.Format("Automatic balancing ({0:n2}) failed", gl_balance))
        End If
        'END BALANCING
        '=================================================================================================================================================


        BValidation.AssertCheckAudit(ctxlocal, CInt(auditno))

        ' Ties the security log entries recorded under unique_id to the invoice number.
        C_Security_Log.SetDocRefNoFromUniqueID(ddx, invoiceno, unique_id)

        'save End of day trans
        Dim eodtrans As New Inv_Till_Transaction

        ' The till transaction records tender converted by the exchange rate: cash net of change,
        ' and vouchers less promotional value. Signs are flipped for payouts. The total is due
        ' less the financed, on-account, loyalty, promotional and direct bank parts.
        eodtrans.Init(ctxlocal)
        eodtrans.auditno = local_auditno
        eodtrans.invoiceno = invoiceno
        eodtrans.tillno = tillno
        eodtrans.amount_cash = (amount_cash - change) * currency_roe
        eodtrans.amount_cheque = amount_cheque * currency_roe
        eodtrans.amount_creditcard = amount_creditcard * currency_roe
        eodtrans.amount_debitcard = amount_debitcard * currency_roe
        eodtrans.amount_directbank = amount_directbank * currency_roe
        eodtrans.amount_voucher = (amount_voucher * currency_roe) - voucher_used_amount
        eodtrans.amount_other = amount_other * currency_roe
        eodtrans.chequeno = chequeno
        eodtrans.custno = custno
        eodtrans.customer_name = customer_name
        eodtrans.bankbranchcode = bankbranchno
        eodtrans.branchno = branchno
        eodtrans.projectno = projectno
        If due < 0 Then
            eodtrans.amount_cash *= -1
            eodtrans.amount_cheque *= -1
            eodtrans.amount_creditcard *= -1
            eodtrans.amount_debitcard *= -1
            eodtrans.amount_directbank *= -1
            eodtrans.amount_other *= -1
        End If
        eodtrans.total = ((due - amount_3rdparty_finance - amount_onaccount - amount_loyalty_currency) * currency_roe) - voucher_used_amount - eodtrans.amount_directbank
        eodtrans.transaction_date = transactiondate
        ctxlocal.Save(eodtrans)


        'SET SOURCE IM
        BValidation.AssertNoDuplicateInvoiceNoInInvTillTrans(ctxlocal, Me.invoiceno)
        ' Saved again so the header holds its final state.
        ctxlocal.Save(Me)

        'Update jobcard if its linked - good but makes rollback unfeasible
        Dim jclist As New Dictionary(Of Integer, melredor.Jobcard_.Jobcard)
        ' Job cards linked on the header or on any line are closed: completed, inactive, ready for
        ' collection, no longer fulfillable and linked to this invoice. Depending on config, their
        ' service item also takes the completion date and the counter reading.
        If jobcardno IsNot Nothing Then
            loadJobcard()
            jclist(CInt(jobcardno)) = Jobcard
        End If
        For Each id As Inv_Invoice_Detail In Details
            If id.jobcardno IsNot Nothing Then
                If Not jclist.ContainsKey(CInt(id.jobcardno)) Then
                    jclist(CInt(id.jobcardno)) = ctxorg.Load(Of melredor.Jobcard_.Jobcard)(id.jobcardno.Value)
                End If
            End If

        Next
        For Each jc As melredor.Jobcard_.Jobcard In jclist.Values
            jc.SuspendPropertyChangeEvent()
            If jc.datecompleted Is Nothing Then jc.datecompleted = Date.Now
            jc.completed = True
            jc.aktief = False
            jc.is_ready_for_collection = True
            jc.can_be_fulfilled = False 'after invoice done, do not allow it to be transferred, nor set on active job
            jc.setInvoice(Me)

            ctxlocal.Save(jc)
            If ctxlocal.Config.getConfigBool("jobcard.lastservicedate.update", True) Or ctxlocal.Config.getConfigBool("jobcard.lastcounter.update", True) Then
                If jc.customerserviceitemno IsNot Nothing Then
                    jc.loadCustomerserviceitem()
                    If ctxlocal.Config.getConfigBool("jobcard.lastservicedate.update", True) Then
                        jc.Customerserviceitem.last_service_date = jc.datecompleted
                    End If
                    If ctxlocal.Config.getConfigBool("jobcard.lastcounter.update", True) Then
                        jc.Customerserviceitem.last_service_reading = jc.counterreading
                    End If

                    ctxorg.Save(jc.Customerserviceitem)
                End If
            End If
        Next


        'update quote if its linked - good but makes rollback unfeasible
        Dim if_qulist As New Dictionary(Of Integer, melredor.Quote.Quote)
        ' Quotes linked on the header or on lines are marked completed and won with today's date,
        ' and linked to this invoice.
        If quoteno IsNot Nothing Then
            loadQuote()
            if_qulist(CInt(quoteno)) = Me.Quote
        End If
        For Each id As Inv_Invoice_Detail In Details
            If id.quoteno IsNot Nothing Then
                If Not if_qulist.ContainsKey(CInt(id.quoteno)) Then
                    if_qulist(CInt(id.quoteno)) = ctxlocal.Load(Of melredor.Quote.Quote)(id.quoteno.Value)
                End If
            End If

        Next
        For Each qu As melredor.Quote.Quote In if_qulist.Values
            qu.Details.Load()
            qu.completed = True
            qu.is_won = True
            qu.datecompleted = Date.Today
            qu.setInvoice(Me)
            ctxlocal.Save(qu)
            qu.Details.Save(ctxlocal)
        Next

        'quote sales order details
        Dim if_solist As New Dictionary(Of Integer, melredor.Quote.Qu_Sales_Order)
        ' For each linked sales order, every order line matched by a line of this invoice moves
        ' its allocation to invoiced. Serials get the invoice number, and lot allocations become
        ' invoiced. Packed and allocated quantities reset, and the order line adds the invoiced
        ' quantity. The order is then marked complete or partly invoiced.
        If salesorderno IsNot Nothing Then
            loadSalesorder()
            if_solist(CInt(salesorderno)) = Salesorder
        End If
        For Each id As Inv_Invoice_Detail In Details
            If id.salesorderno IsNot Nothing Then
                If Not if_solist.ContainsKey(CInt(id.salesorderno)) Then
                    if_solist(CInt(id.salesorderno)) = ctxlocal.Load(Of melredor.Quote.Qu_Sales_Order)(id.salesorderno.Value)
                End If
            End If

        Next

        For Each so As melredor.Quote.Qu_Sales_Order In if_solist.Values
            so.Details.Load()


            For Each sod As melredor.Quote.Qu_Sales_Order_Detail In so.Details
                For Each invd As Inv_Invoice_Detail In Details
                    If sod.salesorderdetailno = invd.salesorderdetailno Then
                        For Each sodsn As melredor.Quote.Qu_Sales_Order_Serial In sod.Serials
                            sodsn.invoiceno = invoiceno
                        Next
                        For Each sodl As melredor.Quote.Qu_Sales_Order_Lot In sod.Lots
                            sodl.quantity_invoiced += sodl.quantity_allocated
                            sodl.quantity_allocated = 0
                            sodl.quantity_packed = 0
                        Next

                        sod.quantity_allocated = 0
                        sod.quantity_invoiced += invd.quantity
                        sod.is_invoice_now = False
                        sod.quantity_packed = 0
                        sod.DoReservedStockLevelsOnSave = False
                    End If

                Next
            Next

            If so.IsComplete() Then
                so.is_complete = True
                so.is_partial_invoiced = False
            Else
                'if it not complete after an invoice is processed then- 
                so.is_partial_invoiced = True
            End If
            ctxlocal.Save(so)
            so.Details.Save(ctxlocal)
        Next

        ' Lets the recurring invoice move its schedule on from this invoice; reloaded through the
        ' posting context, the only one that sees the new invoice.
        If recurinvoiceno IsNot Nothing Then
            loadRecurinvoice(True)
            Recurinvoice.OnInvoice(ctxlocal, Me)
            ctxlocal.Save(Recurinvoice)
        End If

        ' The customer's card level and last buy date are updated. Depending on config, so are the
        ' credit application's pay date and the employer's pay date and pay day.
        If custno IsNot Nothing Then
            loadCust()
            Cust.UpdateLoyaltyCardByThreshold(ctxorg)
            Cust.datelastbuy = invoicedate
            ctxlocal.Save(Cust)
            If _ddx.Config.getConfigBool("invoice.customer.paydate.update", True) Then
                Cust.CreditApplication.Load()

                If Cust.CreditApplication.Other IsNot Nothing Then
                    Cust.CreditApplication.Other.employer_salary_paydate = due_date
                    Cust.CreditApplication.Save(ctxlocal)
                    If Cust.CreditApplication.Other.employerno IsNot Nothing Then ctxlocal.runSQL("UPDATE DB_EMPLOYER SET EMPLOYEE_PAYDATE=@paydate,EMPLOYEE_PAYDAY=@payday WHERE DBEMPLOYERNO=@emno", New With {.paydate = due_date, .payday = CDate(due_date).Day, .emno = Cust.CreditApplication.Other.employerno})
                End If
            End If
        End If

        'Update Stock Level
        ctxlocal.EndSave(False)

    End Sub

    ''' <summary>
    ''' Drops the cached available credit and reloads the customer. CustomerBalance's cached value
    ''' is kept.
    ''' </summary>
    Public Sub RefreshCustomer()
        _creditav_cache = Nothing
        loadCust(True)
    End Sub

    ''' <summary>
    ''' A deleted line revalidates the invoice, which runs Calc, and announces a change to Details.
    ''' Adds, deletes and moves renumber orderer to match list positions. Argument range errors from
    ''' revalidating during a delete are ignored.
    ''' </summary>
    Private Sub Details_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles Details.ListChanged
        If Not Details.IsLoaded Then Return
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Then
            Try
                isValid()
                PropertyHasChanged("Details")
            Catch ex As ArgumentOutOfRangeException
            End Try

        End If
        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded Or e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Or e.ListChangedType = System.ComponentModel.ListChangedType.ItemMoved Then
            For Each dtl As Inv_Invoice_Detail In Details.asList
                dtl.orderer = Details.IndexOf(dtl)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes a processed invoice to a JSON file named INV_ plus the invoice number in foldername,
    ''' and returns its path. Only the header and line keys listed in dignore are kept. The
    ''' customer, stock items and units are carried by code and name, so FromSIE can resolve them by
    ''' lookup.
    ''' </summary>
    Public Function ExportSIE(ByVal foldername As String) As String
        If Me.auditno Is Nothing Then Throw New InvalidBizException("Can only export processed invoices")
        Dim dict As Dictionary(Of String, Object) = Me._ToDictionary()
        Dim dignore As New List(Of String)
        dignore.AddRange(New String() {"invoiceno", "discount_amount", "discount_percent", "due", "due_vat", "editdate", "invoicedate", "invoicetype"})
        dignore.AddRange(New String() {"memo", "note", "orderno", "total_discount_amt", "total_discount_line", "total_discount_perc"})
        dignore.AddRange(New String() {"transactiondate", "currencyno", "sending_warehouseno"})
        Dim i_ignore As List(Of String) = dict.Keys.Where(Function(b) Not dignore.Contains(b)).Select(Function(b) b).ToList
        For Each k As String In i_ignore
            dict.Remove(k)
        Next
        If Me.custno IsNot Nothing Then
            Me.loadCust()
            dict("custcode") = Me.Cust.dbcode
        End If
        dict("__type") = "invoice"
        Me.Details.Load()
        dignore.Clear()
        dignore.AddRange(New String() {"description", "discount_perc", "lookupcode", "note", "orderer", "quantity", "unitprice_exc", "unitprice_inc", "vatamount", "vattype"})
        dignore.AddRange(New String() {"stcode", "barcode", "unit_name", "sending_warehouseno"})
        dict("details") = New List(Of Dictionary(Of String, Object))
        For Each det As Inv_Invoice_Detail In Me.Details
            Dim rdict As Dictionary(Of String, Object) = det._ToDictionary
            If det.stockno IsNot Nothing Then
                det.loadStock()
                rdict("stcode") = det.Stock.stcode
                rdict("barcode") = det.Stock.barcode
                det.loadStock_Unit()
                rdict("unit_name") = det.Stock_Unit.unit_name
            Else
                rdict("stcode") = Nothing
                rdict("barcode") = Nothing
                rdict("unit_name") = Nothing
            End If
            i_ignore = rdict.Keys.Where(Function(b) Not dignore.Contains(b)).Select(Function(b) b).ToList
            For Each k As String In i_ignore
                rdict.Remove(k)
            Next
            dict("details").add(rdict)
        Next
        Dim sX As String = Newtonsoft.Json.JsonConvert.SerializeObject(dict, Newtonsoft.Json.Formatting.Indented)
        Dim fn As String = IO.Path.Combine(foldername, String.Format("INV_{0}.sie", Me.invoiceno))
        Dim fs As IO.StreamWriter = IO.File.CreateText(fn)
        fs.Write(sX)
        fs.Close()
        Return fn
    End Function

    ''' <summary>
    ''' Rebuilds a new, unposted invoice from an ExportSIE file. The invoice number is dropped and
    ''' the type marker must read invoice. The customer is looked up by code, and a missing one is
    ''' fatal only for type A. Each line becomes a heading when it has no stock code; otherwise its
    ''' stock item and unit must exist. The file name is appended to the note, and loading mode
    ''' stays on throughout.
    ''' </summary>
    Public Shared Function FromSIE(ByVal ddx As MelreDorContext, ByVal fn As String) As Inv_Invoice
        Dim inv As New Inv_Invoice
        inv.Init(ddx)
        Dim json As String
        Dim fs As IO.StreamReader = IO.File.OpenText(fn)
        json = fs.ReadToEnd()
        fs.Close()
        Dim d As Dictionary(Of String, Object) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(json)
        d.Remove("invoiceno")
        d = Inv_Invoice._SanitizeDictionary(d)
        d = inv._PrepareExternalDictionary(d)
        If d("__type") <> "invoice" Then Throw New InvalidBizException("Not An Exported Invoice")
        ' The nested details arrive as untyped JSON, so they are turned back into dictionaries by
        ' parsing their text again.
        d("details") = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(d("details").ToString())
        inv.__LoadingMode = True
        inv._FromDictionary(d)
        If d.ContainsKey("custcode") Then
            Dim custcode As String = CStr(d("custcode"))
            If Not String.IsNullOrEmpty(custcode) Then
                Dim custm As melredor.Customer.Dbmaster = melredor.Customer.Dbmaster.forDbCode(ddx, custcode)
                If custm IsNot Nothing Then
                    inv.setCust(custm)
                Else
                    If inv.invoicetype = "A" Then Throw New DatabaseNotFoundException(String.Format("Customer with code '{0}' not found!", custcode))
                End If
            End If
        End If
        For Each jd As Dictionary(Of String, Object) In d("details")
            jd = Inv_Invoice_Detail._SanitizeDictionary(jd)
            Dim det As New Inv_Invoice_Detail
            det.Init(ddx)
            If String.IsNullOrEmpty(CStr(jd("stcode"))) Then
                det.is_grouper = True
            Else
                det.stockno = melredor.Stock.Stmaster.StocknoNoforStCode(ddx, CStr(jd("stcode")))
                If det.stockno Is Nothing Then Throw New DatabaseNotFoundException(String.Format("Stock Item with stcode '{0}' not found!", jd("stcode")))
                det.stock_unitno = melredor.Stock.Stock_Unit_Price.UnitNoforName(ddx, CInt(det.stockno), CStr(jd("unit_name")))
                If det.stock_unitno Is Nothing Then Throw New DatabaseNotFoundException(String.Format("Stock Item Unit with name '{0}' not found!", jd("unit_name")))
            End If
            jd = det._PrepareExternalDictionary(jd)
            det.__LoadingMode = True
            det._FromDictionary(jd)
            det.__LoadingMode = False
            det.setInvoice(inv)
            inv.Details.Add(det)
        Next
        If String.IsNullOrEmpty(inv.note) Then
            inv.note = "From: " & My.Computer.FileSystem.GetName(fn)
        Else
            inv.note &= vbCrLf & "From: " & My.Computer.FileSystem.GetName(fn)
        End If
        inv.__LoadingMode = False
        Return inv
    End Function

    ''' <summary>
    ''' The header dictionary, tagged with the runtime type name, plus each line's dictionary.
    ''' </summary>
    Public Function _Serializable() As Dictionary(Of String, Object)
        Dim ret = _ToDictionary()
        ret("__type") = Me.GetType.ToString
        Me.Details.Load()
        ret("details") = Me.Details._ToDictionaryList
        Return ret
    End Function

    ''' <summary>
    ''' Re-exposes the base Rep with BrowsableAttribute set to True, so property grids show it.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    Public Overrides ReadOnly Property Rep() As melredor.Employee.Employees
        Get
            Return MyBase.Rep
        End Get
    End Property

    'For report temp storage
    Public Property Company As melredor.Common.C_Branches
    Public Property _Rpt_Customer As melredor.Customer.Dbmaster
    Public Property _Rpt_Customer_CreditApplication As melredor.Customer.Dbcrapplication
    Public Property _Rpt_Customer_Employer As melredor.Customer.Db_Employer
    Public Property _Rpt_AgeAnalysis As melredor.Queries.customer_age_analysis
    Public Property _Rpt_Jobcard As melredor.Jobcard_.Jobcard

    ''' <summary>
    ''' Name of the invoice currency, or of the context's default currency when none is set; "-"
    ''' when there is no context.
    ''' </summary>
    Public ReadOnly Property CurrencyName As String
        Get
            If _ddx Is Nothing Then Return "-"
            If currencyno IsNot Nothing Then
                loadCurrency()
                Return Currency.description
            End If
            Return _ddx.DefaultCurrency.description
        End Get
    End Property

    Public ReadOnly Property CurrencyCode As String
        Get
            If _ddx Is Nothing Then Return "-"
            If currencyno IsNot Nothing Then
                loadCurrency()
                Return Currency.iso_currency_code
            End If
            Return _ddx.DefaultCurrency.iso_currency_code
        End Get
    End Property

    Public ReadOnly Property _Rpt_CopyDescription As String
        Get
            ' Uses copycount, which IncrementCopyCount raises after each report output.
            If copycount = 0 Then Return Main.TR("Computer Generated Original")
            Return Main.TR("Computer Generated Copy")
        End Get
    End Property

    ''' <summary>
    ''' Type A reports use the customer record; other types use the stored name, or Cash.
    ''' </summary>
    Public ReadOnly Property _Rpt_CustomerName As String
        Get
            If invoicetype = "A" Then Return Cust.name
            Return AppCore.Utils.coalesce(customer_name, "Cash")
        End Get
    End Property
    Public ReadOnly Property _Rpt_VatNo As String
        Get
            If invoicetype = "A" Then Return Cust.vatregistration
            Return customer_vatno
        End Get
    End Property
    Public ReadOnly Property _Rpt_CustomerCode As String
        Get
            If invoicetype = "A" Then Return Cust.dbcode
            Return AppCore.Utils.coalesce(customer_code, "CASH")
        End Get
    End Property

    ''' <summary>
    ''' For type A, an empty stored address falls back to the customer's billing address when there
    ''' is one. Other types use the stored text as is.
    ''' </summary>
    Public ReadOnly Property _Rpt_BillingAddress As String
        Get
            If invoicetype = "A" Then
                If String.IsNullOrEmpty(Me.customer_address) Then
                    If Cust.BillingAddress IsNot Nothing Then
                        Return Cust.BillingAddress.asString
                    End If
                End If
                Return Me.customer_address
            End If
            Return Me.customer_address
        End Get
    End Property

    Public ReadOnly Property _Rpt_DeliveryAddress As String
        Get
            If invoicetype = "A" Then
                If String.IsNullOrEmpty(Me.customer_delivery_address) Then
                    If Cust.DeliveryAddress IsNot Nothing Then
                        Return Cust.DeliveryAddress.asString
                    End If
                End If
                Return Me.customer_delivery_address
            End If
            Return customer_delivery_address
        End Get
    End Property

    ''' <summary>
    ''' Bumps copycount in memory and, when there is a context, in the database, treating a stored
    ''' null as zero.
    ''' </summary>
    Public Sub IncrementCopyCount()
        'after report output
        copycount += 1
        If _ddx Is Nothing Then Return

        _ddx.runSQL("UPDATE inv_invoice SET copycount=coalesce(copycount,0)+1 WHERE invoiceno=@invoiceno", New With {.invoiceno = Me.invoiceno})
    End Sub

    Public ReadOnly Property _Rpt_Due_Exc As Decimal
        Get
            ' Due less its VAT.
            Return due - due_vat
        End Get
    End Property

    ''' <summary>
    ''' Comma-joined labels for every tender kind above zero. The card, other and cheque labels come
    ''' from config.
    ''' </summary>
    Public ReadOnly Property PaymentMethodDescription As String
        Get
            Dim ar As New List(Of String)
            If amount_cash > 0 Then ar.Add("Cash")
            If amount_creditcard > 0 Then ar.Add(_ddx.Config.getConfigStr("invoice.label.payment.creditcard"))
            If amount_debitcard > 0 Then ar.Add(_ddx.Config.getConfigStr("invoice.label.payment.debitcard"))
            If amount_other > 0 Then ar.Add(_ddx.Config.getConfigStr("invoice.label.payment.othercard"))
            If amount_cheque > 0 Then ar.Add(_ddx.Config.getConfigStr("invoice.label.payment.cheque"))
            If amount_directbank > 0 Then ar.Add("EFT / Direct Bank")
            If amount_loyalty_currency > 0 Then ar.Add("Loyalty")
            If amount_voucher > 0 Then ar.Add("Voucher")
            If amount_3rdparty_finance > 0 Then ar.Add("3rd Party Finance")
            If amount_onaccount > 0 Then ar.Add("On Account")
            Return String.Join(",", ar.ToArray())
        End Get
    End Property

    Public ReadOnly Property HasCardPayment As Boolean
        Get
            If amount_debitcard > 0 Then Return True
            If amount_creditcard > 0 Then Return True
            Return False
        End Get
    End Property

    'security

    Public ReadOnly Property Signature_SignedBy As String
        Get
            ' Parses the stored signature; an unreadable one yields ERR.
            If String.IsNullOrEmpty(signature_data) Then Return Nothing
            Dim sg As String
            Try
                Dim x As melredor.App.Signature = melredor.App.Signature.FromStorageString(signature_data)
                sg = x.signedby
            Catch ex As Exception
                sg = "ERR"
            End Try
            Return sg
        End Get
    End Property
    Public ReadOnly Property Signature_Date As Date
        Get
            ' Returning Nothing from a Date property gives the default Date value, so a missing
            ' signature and an unreadable one read the same.
            If String.IsNullOrEmpty(signature_data) Then Return Nothing
            Dim sg As Date
            Try
                Dim x As melredor.App.Signature = melredor.App.Signature.FromStorageString(signature_data)
                sg = x.signeddatetime
            Catch ex As Exception
                sg = Nothing
            End Try
            Return sg
        End Get
    End Property

    ''' <summary>
    ''' Hash from HashBuilder.Sha1Hash over due and each line's description, quantity and inclusive
    ''' total, headings included. Other header edits leave the hash unchanged.
    ''' </summary>
    Public Function GetStableDocumentHash() As String
        Dim hb As New AppCore.HashBuilder()
        hb.add(due)

        For Each itm As Inv_Invoice_Detail In Details
            hb.add(itm.description)
            hb.add(itm.quantity)
            hb.add(itm.linetotal_inc)


        Next
        Return hb.Sha1Hash
    End Function

    Public ReadOnly Property DueInCents As Integer
        Get
            ' CInt rounds to the nearest whole number, with halves going to even: 12.345 gives
            ' 1234.5, which becomes 1234.
            Return CInt(due * 100)
        End Get
    End Property

    ''' <summary>
    ''' Numbers groups in list order: each heading starts a new group and passes its description to
    ''' the lines that follow. Lines before the first heading get an empty heading and group 0. For
    ''' a heading H followed by two lines, all three get H and group 1.
    ''' </summary>
    Public Sub UpdateGroupHeadings()
        Dim group_heading As String = ""
        Dim group_id As Integer = 0
        For Each det As Inv_Invoice_Detail In Details
            If det.is_grouper Then
                det.group_heading = det.description
                group_heading = det.group_heading
                group_id += 1
            End If
            det.group_heading = group_heading
            det.Group_ID = group_id
        Next
    End Sub

    Public Function DetailsWithoutGroupHeadings() As MelreDorDetailBindingList(Of Inv_Invoice, Inv_Invoice_Detail)
        ' Copies the list, empties the copy and refills it with only the non-heading lines.
        Dim ar As MelreDorDetailBindingList(Of Inv_Invoice, Inv_Invoice_Detail) = Details.Copy()
        ar.Clear()
        For Each det As Inv_Invoice_Detail In Details
            If det.is_grouper Then Continue For
            ar.Add(det)
        Next
        Return ar
    End Function

    Public Function ShallowCopy() As Inv_Invoice
        ' MemberwiseClone copies fields only, so the copy shares Details, Images, Hooks and the
        ' caches with this invoice.
        Return DirectCast(MemberwiseClone(), Inv_Invoice)
    End Function

    ''' <summary>
    ''' Gross margin over stock lines that are not trade-ins, using last purchase cost or line cost
    ''' price depending on config. For example, an exclusive 200 against a cost of 150 gives 25.
    ''' Returns 0 when the exclusive total is zero.
    ''' </summary>
    Public ReadOnly Property GrossProfitMargin() As Decimal
        Get
            Dim marginpercent As Decimal
            Dim grossprofit As Decimal = 0
            Dim exc_total As Decimal = 0
            Dim effective_total_cost As Decimal

            Dim use_det_costprice_as_lastcost As Boolean = _ddx.Config.getConfigBool("invoice.markup.use_last_purchase_cost", True)

            For Each det As Inv_Invoice_Detail In Me.Details
                If det.stockno Is Nothing Then Continue For
                If det.is_tradein Then Continue For
                If det.Stock.is_trade_in Then Continue For


                If use_det_costprice_as_lastcost Then
                    effective_total_cost = AppCore.Utils.SmartRound((det.LastPurchaseCost * det.quantity), 2)
                Else
                    effective_total_cost = AppCore.Utils.SmartRound((det.costprice * det.quantity), 2)
                End If


                exc_total += det.linetotal_exc
                grossprofit += (det.linetotal_exc - effective_total_cost)
            Next

            If exc_total = 0 Then Return 0
            marginpercent = AppCore.Utils.SmartRound(((grossprofit / exc_total) * 100), 2)

            Return marginpercent

        End Get
    End Property

    Public ReadOnly Property Markup() As Decimal
        Get
            ' Converts the margin percentage with Utils.MarginToMarkup.
            Return Utils.MarginToMarkup(GrossProfitMargin())
        End Get
    End Property

    ''' <summary>
    ''' For receiving and tracing cases where we need current allocated cash until day end
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TotalTenderedDiff() As Decimal
        Get
            ' The larger of the on-account amount and change, capped at due, all taken as absolute
            ' values: due 100 with 30 on account and no change gives 30.
            Return Math.Min(Math.Max(Math.Abs(amount_onaccount), Math.Abs(change)), Math.Abs(due))
        End Get
    End Property

    ''' <summary>
    ''' The deposit already paid on the linked sales order, or zero without one.
    ''' </summary>
    Public ReadOnly Property deposit_amount_paid() As Decimal
        Get
            If salesorderno IsNot Nothing Then
                loadSalesorder()
                Return Salesorder.deposit_amount_paid
            End If
            Return 0
        End Get
    End Property

    Public ReadOnly Property TotalLessDeposit() As Decimal
        Get
            Return due - deposit_amount_paid
        End Get
    End Property

#Region "ITransportable Implementation"
    Public Function TransportID() As String Implements ITransportable.TransportID
        ' The invoice number serves as the transport id.
        Return CStr(invoiceno)
    End Function

    ''' <summary>
    ''' Always Nothing; no local id is resolved for invoices.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ByVal ddx As MelreDorContext, ByVal id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return Nothing
    End Function

    ''' <summary>
    ''' The base transport dictionary plus the invoice id, and each line's transport dictionary
    ''' under [lines].
    ''' </summary>
    Public Function GetTransportableDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim x As Dictionary(Of String, Object) = DDbase.TransportDictionary(Me)
        x("[invoice.id]") = Me.TransportID
        Dim arr As New List(Of Dictionary(Of String, Object))
        Me.Details.Load()
        For Each detail_row As Inv_Invoice_Detail In Details
            arr.Add(detail_row.GetTransportableDictionary)
        Next
        x("[lines]") = arr
        Return x
    End Function
    ''' <summary>
    ''' Rebuilds from a transport dictionary with property events suspended, so neither Calc nor the
    ''' customer defaults run while loading. Init resets the defaults first, then the base values
    ''' apply. The note is replaced by INV plus the source id, and lines are added in order.
    ''' </summary>
    Public Sub LoadFromTransportableDictionary(ByVal d As System.Collections.Generic.Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        Me.SuspendPropertyChangeEvent()
        Me.Init(_ddx)
        DDbase.BaseLoadFromTransportableDictionary(Me, d)

        If d.ContainsKey("[invoice.id]") Then
            Me.note = String.Format("INV{0}", d("[invoice.id]"))
        End If
        For Each det As Dictionary(Of String, Object) In d("[lines]")
            Dim invoicedet As New Inv_Invoice_Detail
            invoicedet.Init(_ddx)
            invoicedet.LoadFromTransportableDictionary(det)
            invoicedet.setInvoice(Me)
            Me.Details.Add(invoicedet)
        Next
        Me.ResumePropertyChangeEvent()
    End Sub

#End Region

    Public Function ImageCount() As Integer
        Return ImageCountTag(Nothing)
    End Function

    ''' <summary>
    ''' Counts images with the given tag; ImageCount passes Nothing.
    ''' </summary>
    Public Function ImageCountTag(ByVal tag As String) As Integer
        Return DDimageSupport.ImageCountTag(Me, tag)
    End Function

    Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
        Me.Images.Load()
        Return DDimageSupport.getDocImagesHelper(Of Inv_Invoice_Image)(Me.Images)
    End Function

    Public Sub saveDocImages(ByVal dimgs As System.ComponentModel.BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Inv_Invoice_Image, Inv_Invoice)(_ddx, dimgs, Me.Images, Me)
    End Sub

    ''' <summary>
    ''' A new image row linked to this invoice and to the given document image, for the image
    ''' helpers to save.
    ''' </summary>
    Public Function NewImage(ByVal img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim x As New Inv_Invoice_Image
        x._ddx = _ddx
        x.setDocimg(img)
        x.setInvoice(Me)
        Return x
    End Function
    ''' <summary>
    ''' Only a valid customer_email is returned, so the list may be empty.
    ''' </summary>
    Public Function GetInvoiceEmails() As List(Of System.Net.Mail.MailAddress)
        Dim mls As New List(Of System.Net.Mail.MailAddress)
        If AppCore.Utils.isValidEmail(customer_email) Then
            mls.Add(New System.Net.Mail.MailAddress(customer_email))
        End If
        Return mls
    End Function

    ''' <summary>
    ''' Fills empty report addresses for customer invoices. Billing comes from the chosen address
    ''' number, else the customer's billing address. Delivery works the same way and finally falls
    ''' back to the billing text.
    ''' </summary>
    Public Sub AutoFillAddressForReport()
        If Me.custno Is Nothing Then Return
        If String.IsNullOrEmpty(customer_address) Then
            If customer_billing_addressno IsNot Nothing Then
                customer_address = Me.Customer_Billing_Address.asString
            ElseIf Cust.BillingAddress IsNot Nothing Then
                customer_address = Cust.BillingAddress.asString
            End If
        End If
        If String.IsNullOrEmpty(customer_delivery_address) Then
            If customer_delivery_addressno IsNot Nothing Then
                customer_delivery_address = Me.Customer_Delivery_Address_Object.asString
            ElseIf Cust.DeliveryAddress IsNot Nothing Then
                customer_delivery_address = Cust.DeliveryAddress.asString
            Else
                customer_delivery_address = customer_address
            End If
        End If
    End Sub

    ''' <summary>
    ''' Before posting, lets a credit balance reduce one tender: the first of cash, debit card,
    ''' credit card or cheque that is above zero drops by the credit, but not below zero. Example: a
    ''' balance of -30 with 100 cash leaves 70 cash.
    ''' </summary>
    Public Sub UseCustomerCreditBalance()
        If auditno Is Nothing Then
            If CustomerBalance < 0 Then
                Dim available_credit_balance As Decimal = CustomerBalance * -1
                If amount_cash > 0 Then
                    amount_cash = Math.Max(0, amount_cash - available_credit_balance)
                Else
                    If amount_debitcard > 0 Then
                        amount_debitcard = Math.Max(0, amount_debitcard - available_credit_balance)
                    Else
                        If amount_creditcard > 0 Then
                            amount_creditcard = Math.Max(0, amount_creditcard - available_credit_balance)
                        Else
                            If amount_cheque > 0 Then
                                amount_cheque = Math.Max(0, amount_cheque - available_credit_balance)
                            End If
                        End If
                    End If
                End If
            End If

        End If
    End Sub


End Class
End Namespace
