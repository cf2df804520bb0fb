' Builds and maintains a sales quote and its lines. It covers setup from configuration defaults or
' from a jobcard, sales order, template or invoice, then running totals, validation, conversion to
' an invoice, and export and import as JSON files. Init must run first, because it stores the
' context in _ddx, which addLine, the change handlers, CheckRules and isValid all read. Changes to
' header fields reach Quote_PropertyChanged, which applies customer defaults, exchange rate and
' price resets, then recalculates through Calc. Details_ListChanged keeps each line's orderer
' equal to its list position. Conversion validates, builds an invoice, checks that its line and
' total amounts agree with the quote, then processes it.
Imports AppCore
Imports melredor.Service
Imports ServiceStack.Text
Imports Newtonsoft.Json

Namespace Quote
Partial Public Class Quote
    Inherits DD.Quote.Quote
    Implements IStockRelatedMain(Of Quotedetail)
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport

    ''' <summary>
    ''' Line items of the quote, including heading (grouper) lines; its ListChanged event drives
    ''' recalculation and renumbering of the orderer field named in the constructor.
    ''' </summary>
    Public WithEvents Details As MelreDorDetailBindingList(Of Quote, Quotedetail)
    Public WithEvents Images As MelreDorDetailBindingList(Of Quote, Quote_Image)

    ''' <summary>
    ''' Both child lists exist from construction, before Init or any Load call, so event wiring and
    ''' later Load calls always have an object to work on.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Details = New MelreDorDetailBindingList(Of Quote, Quotedetail)("quoteno", Me, "orderer")
        Images = New MelreDorDetailBindingList(Of Quote, Quote_Image)("quoteno", Me)
    End Sub

    ''' <summary>
    ''' Sets new-quote defaults and stores the context that most other members depend on. Pay type
    ''' becomes "C" only when "invoice.type.default" is exactly "C"; every other value, including an
    ''' empty one, gives "A".
    ''' </summary>
    Public Overloads Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Details.NewMaster()
        setTaxsystem(ddx.DefaultTaxSystem)
        datequote = Date.Today
        setEmployee(ddx.ActiveUser)
        setBranch(ddx.DefaultBranch)
        If ddx.Config.getConfigStr("invoice.type.default") = "C" Then
            quotepaytype = "C"
        Else
            quotepaytype = "A"
        End If
        Me.is_estimate = ddx.Config.getConfigBool("quote.default.estimate")
        currencyno = coalesceNonZero(ddx.Config.getConfigInt("invoice.currency.default"), ddx.Config.getConfigInt("app.currency.default"))
        allow_abovemaxdiscount = False
		allow_belowcost = ddx.Config.getConfigBool("invoice.line.allow_below_cost")
		allow_belowminstgroupmarkup = ddx.Config.AllowBelowStockGroupMinMarkup
    End Sub

    ''' <summary>
    ''' Init runs first so defaults exist, then jobcard header values overwrite them. Here the
    ''' fallback is inverted: jobcardtype "A" gives "A" and any other value gives cash "C".
    ''' </summary>
    Public Sub InitFromJobcard(ddx As MelreDorContext, jc As Jobcard_.Jobcard)
        Init(ddx)
        If jc.jobcardtype = "A" Then
            quotepaytype = "A"
        Else
            quotepaytype = "C"
        End If
        custno = jc.custno
        taxsystemno = jc.taxsystemno
        employeeno = jc.employeeno
        branchno = jc.branchno
        checkbyno = jc.checkbyno
        contact = coalesceEmpty(jc.contact, jc.customer_name)
        contact_number = jc.contact_telno

        customer_billing_addressno = jc.customer_billing_addressno
        customer_address = jc.customer_address
        customer_delivery_addressno = jc.customer_delivery_addressno
        customer_delivery_address = jc.customer_delivery_address

        nota = jc.note1
        nota2 = jc.note2
        orderno = jc.orderclient
        use_freehand_detail = jc.use_freehand_detail
        freehand_detail_description = jc.freehand_detail_description

        ' The jobcard's lines are loaded before iterating. Each one becomes a new quote line that
        ' is linked to this quote before it is initialised from the source line, and totals are
        ' recalculated once at the end.
        jc.Details.Load()
        For Each jcd As Jobcard_.Jobdetails In jc.Details
            Dim d As New Quotedetail
            d.setQuote(Me)
            d.InitFromJobcardDetail(ddx, jcd)
            Details.Add(d)
        Next
        Calc()
    End Sub

    ''' <summary>
    ''' Same pattern as the jobcard path, except only the address texts are copied, not the address
    ''' numbers. The note is built as "Sales Order {no} {note}", so sales order 12 with note
    ''' "urgent" gives "Sales Order 12 urgent".
    ''' </summary>
    Public Overloads Sub InitFrom(ddx As MelreDorContext, jc As melredor.Quote.Qu_Sales_Order)
        Init(ddx)
        If jc.paytype = "A" Then
            quotepaytype = "A"
        Else
            quotepaytype = "C"
        End If
        custno = jc.customerno
        taxsystemno = jc.taxsystemno
        employeeno = jc.employeeno
        branchno = jc.branchno

        contact = jc.contact_name
        contact_number = jc.contact_number

        customer_address = jc.customer_address
        customer_delivery_address = jc.customer_delivery_address


        nota = String.Format("Sales Order {0} {1}", jc.salesorderno, jc.note)
        orderno = jc.customer_orderno
        use_freehand_detail = jc.use_freehand_detail
        freehand_detail_description = jc.freehand_detail_description


        jc.Details.Load()
        For Each jcd In jc.Details
            Dim d As New Quotedetail
            d.setQuote(Me)
            d.InitFrom(ddx, jcd)
            Details.Add(d)
        Next
        Calc()
    End Sub

    ''' <summary>
    ''' Init must come before loading the template's lines, because AddItemsFromQuoteTemplate adds
    ''' stock lines through addLine, which uses the stored _ddx.
    ''' </summary>
    Public Sub InitFromQuoteTemplate(ddx As MelreDorContext, _
            qt As Quote)
        Init(ddx)
        qt.Details.Load()
        AddItemsFromQuoteTemplate(qt)
    End Sub

    ''' <summary>
    ''' Appends the template's lines in order: headings as they are, stock lines priced afresh
    ''' for this quote with the template's quantity and descriptions.
    ''' </summary>
    Public Sub AddItemsFromQuoteTemplate(qt As Quote)
        For Each tl As Quotedetail In qt.Details
            If tl.is_grouper Then
                Dim h = addHeadingLine(Details.Count)
                h.description = tl.description
                h.group_heading = tl.group_heading
            ElseIf tl.stockno.HasValue Then
                ' Each addLine call recalculates and runs rule checks on its own; the Calc after
                ' the loop covers the final state.
                Dim d = addLine(_ddx, tl.stockno.Value, tl.stock_unitno)
                d.quantity = tl.quantity
                d.description = tl.description
                d.description_long = tl.description_long
            End If
        Next
        Calc()
    End Sub

    Public Sub InitFromInvoice(ddx As MelreDorContext, _
            inv As Invoice.Inv_Invoice)
        Init(ddx)
        UpdateFromInvoice(ddx, inv)
    End Sub

    ''' <summary>
    ''' Synchronises header and lines with an invoice, matching lines by object identity through
    ''' each invoice line's _temp_quote_detail. Example: quote lines Q1 and Q2, invoice lines I1
    ''' (linked to Q1) and I2 (unlinked). Q1 is updated, a new line Q3 is created for I2 and linked,
    ''' and Q2 is deleted.
    ''' </summary>
    Public Sub UpdateFromInvoice(ddx As MelreDorContext, _
            inv As Invoice.Inv_Invoice)
        If inv.invoicetype = "A" Then
            quotepaytype = "A"
        Else
            quotepaytype = "C"
        End If
        custno = inv.custno
        employeeno = inv.repno
        nota = inv.note
        orderno = inv.orderno
        customer_billing_addressno = inv.customer_billing_addressno
        customer_address = inv.customer_address
        customer_delivery_addressno = inv.customer_delivery_addressno
        customer_delivery_address = inv.customer_delivery_address
        contact = inv.customer_name

        Dim bf As Boolean
        For Each id In inv.Details
            bf = False
            ' Looks for the quote line this invoice line already points to; only an exact
            ' reference match counts.
            For Each irl In Details
                If id._temp_quote_detail IsNot Nothing _
                        AndAlso irl Is id._temp_quote_detail Then
                    bf = True
                    irl.UpdateFromInvoiceRow(id)
                End If
            Next

            ' The new line's link is stored on the invoice line so the removal pass below
            ' recognises it and keeps it.
            If Not bf Then
                Dim new_qrl As New Quotedetail
                new_qrl.InitFrom(ddx, id, Me)
                id._temp_quote_detail = new_qrl
                Details.Add(new_qrl)
            End If
        Next
        ' Iterates a copy because DeleteItem removes entries from Details while the loop runs.
        For Each irl In Details.Copy()
            Dim af As Boolean = False
            For Each id In inv.Details
                If id._temp_quote_detail IsNot Nothing _
                        AndAlso irl Is id._temp_quote_detail Then
                    af = True
                End If
            Next
            If Not af Then
                Details.DeleteItem(ddx, irl)
            End If
        Next
        ' The result is not used here; the call refreshes _error and column errors and runs the
        ' rule check before the totals are recalculated.
        isValid()
        Calc()
    End Sub

    ''' <summary>
    ''' Convenience overload that uses the context stored by Init.
    ''' </summary>
    Public Overloads Function addLine( _
            stockno As Integer, unitno As Integer?, _
            Optional rule_action As Invoice.Inv_Rule_Action = Nothing) As Quotedetail
        Return addLine(_ddx, stockno, unitno, rule_action)
    End Function

    ''' <summary>
    ''' Interface entry point; it passes no rule action, so the new line always triggers a rule
    ''' check.
    ''' </summary>
    Public Overloads Function addLine( _
            ddx As MelreDorContext, _
            stockno As Integer, unitno As Integer?) As Quotedetail Implements IStockRelatedMain(Of Quotedetail).addLine
        Return addLine(ddx, stockno, unitno, Nothing)
    End Function


    ''' <summary>
    ''' Links, initialises and appends one stock line, then records its list index as orderer and
    ''' recalculates. CheckRules runs only for lines not created by a rule action, so lines added by
    ''' a rule do not start another rule pass.
    ''' </summary>
    Private Overloads Function addLine( _
            ddx As MelreDorContext, _
            stockno As Integer, unitno As Integer?, _
            Optional rule_action As Invoice.Inv_Rule_Action = Nothing) As Quotedetail
        Dim d As New Quotedetail
        d.setInv_Rule_Action(rule_action)
        d.setQuote(Me)
        d.Init(ddx, stockno, unitno)
        Details.Add(d)
        d.orderer = Details.IndexOf(d)
        Calc()
        If rule_action Is Nothing Then CheckRules()
        Return d
    End Function

#Region "Property change handling"
    ''' <summary>
    ''' Completed quotes are left exactly as loaded. Otherwise a missing tax system is filled from
    ''' the current one, a zero exchange rate becomes 1, and the below-cost setting can only be
    ''' switched on here, never off.
    ''' </summary>
    Private Sub Quote_AfterLoad() Handles Me.AfterLoad
        If completed Then Exit Sub
        If Not taxsystemno.HasValue Then
            setTaxsystem(Common.C_Tax_System.Current(_ddx))
        End If
        If currency_roe_default = 0 Then currency_roe_default = 1
		If _ddx.Config.getConfigBool("invoice.line.allow_below_cost") Then
			allow_belowcost = True
		End If
    End Sub

	''' <summary>
	''' Stamps the editing user and today's date on every modified save.
	''' </summary>
	Private Sub Quote_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
		edituserno = _ddx.ActiveUserNo
		editdate = Date.Today
	End Sub

    ''' <summary>
    ''' Each block reacts to one property name; several blocks assign other properties, and those
    ''' assignments can start their own blocks. Choosing cash pay type clears the customer. Setting
    ''' the quote date moves the follow-up date to two days later.
    ''' </summary>
    Private Sub Quote_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        If e.PropertyName = "quotepaytype" Then
            If quotepaytype = "C" Then
                custno = Nothing
            End If
        End If

        If e.PropertyName = "datequote" Then
            If datequote IsNot Nothing Then
                datefollowup = datequote.Value.AddDays(2)
            End If
        End If

        ' On a new customer, contact, phone and email are first taken from the customer record.
        ' They are then overridden by the non-billing contact, or failing that the billing-email
        ' contact, only where its values are non-empty. Address text and numbers are cleared, and
        ' the tax system is taken from the customer when it has one.
        If e.PropertyName = "custno" And custno IsNot Nothing Then
            loadCust()
            contact_email = ""
            contact = Cust.name
            contact_number = Cust.tel

            Dim bcontact As Customer.Dbcontactdetail = Nothing
            bcontact = coalesce(Cust.NonBillingContact, _
                    Cust.BillingEmailContact)

            If bcontact IsNot Nothing Then
                contact_email = bcontact.emailaddress
                If Not String.IsNullOrEmpty(bcontact.cellno) Then
                    contact_number = bcontact.cellno
                End If
                If Not String.IsNullOrEmpty(bcontact.name) Then
                    contact = bcontact.name
                End If
            End If

            customer_address = Nothing
            customer_billing_addressno = Nothing
            customer_delivery_address = Nothing
            customer_delivery_addressno = Nothing
            If Cust.taxsystemno IsNot Nothing Then
                taxsystemno = Cust.taxsystemno
                loadTaxsystem()
            End If
            ' The customer's rep becomes the employee only when the config flag is on and a rep is
            ' set; every other case uses the active user.
            If _ddx.Config.getConfigBool("invoice.default_to_customer_rep") Then
                If Cust.rep_empno IsNot Nothing Then
                    employeeno = Cust.rep_empno
                Else
                    employeeno = _ddx.ActiveUserNo
                End If
            Else
                employeeno = _ddx.ActiveUserNo
            End If


            If Cust.currencyno IsNot Nothing Then currencyno = Cust.currencyno

            If _ddx.Config.getConfigBool("quote.reset_prices_on_customer_change") Then
                ResetPrices()
            End If
        End If

        ' Estimate and proforma exclude each other: setting either one to True clears the other,
        ' while setting one to False leaves the other untouched.
        If e.PropertyName = "is_estimate" AndAlso is_estimate Then
            is_proforma = False
        End If

        If e.PropertyName = "is_proforma" AndAlso is_proforma Then
            is_estimate = False
        End If


        ' The rate stays 1 when no currency is set or the currency equals the app default.
        ' Otherwise it is the multiplying exchange rate from the default currency, and a zero
        ' result falls back to 1.
        If e.PropertyName = "currencyno" Then
            If Me.currencyno IsNot Nothing Then
                If _ddx.Config.getConfigInt("app.currency.default") = Me.currencyno = True Then
                    Me.currency_roe_default = 1
                Else
                    Me.currency_roe_default = Common.C_Currency.GetMulExchangeRate(Me._ddx, _ddx.Config.getConfigInt("app.currency.default"), Me.currencyno)
                    If Me.currency_roe_default = 0 Then Me.currency_roe_default = 1
                End If
            Else
                Me.currency_roe_default = 1
            End If
        End If

        ' A rate change reprices every eligible line through ResetPrices.
        If e.PropertyName = "currency_roe_default" Then
            ResetPrices()
        End If

        ' A line's inclusive total change runs rules and then totals between
        ' SuspendPropertyChangeEvent and ResumePropertyChangeEvent.
        If TypeOf sender Is Quotedetail AndAlso e.PropertyName = "total_inc" Then
            SuspendPropertyChangeEvent()
            CheckRules()
            Calc()
            ResumePropertyChangeEvent()
        Else
            ' For every other change, exceptions from Calc are swallowed, so a failing
            ' recalculation never interrupts the property assignment that triggered it.
            Try
                Calc()
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Completed quotes keep their prices. Lines without stock, such as headings, and NSI stock
    ''' items are also skipped, so only ordinary stock lines are repriced.
    ''' </summary>
    Private Sub ResetPrices()
        If completed Then Exit Sub
        For Each d As Quotedetail In Details
            If d.stockno IsNot Nothing Then
                If d.Stock.nsiitem Then Continue For
                d.ResetPrice()
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Raises two notifications per line change, for example "detail_quantity" followed by
    ''' "details".
    ''' </summary>
    Protected Friend Overridable Sub DetailChanged(detailprop As String)
        PropertyHasChanged("detail_" & detailprop)
        PropertyHasChanged("details")
    End Sub

    ''' <summary>
    ''' Does nothing until the lines are loaded. Otherwise a fresh InvoiceServices over this quote
    ''' supplies all three totals each time.
    ''' </summary>
    Public Sub Calc()
        If Not Details.IsLoaded Then Return
        Dim isvc As New InvoiceServices(Me)
        total_exc = isvc.totalex
        total_inc = isvc.totalinc
        total_tax = isvc.taxtotal
    End Sub

#Region "Details handling"

    ''' <summary>
    ''' Deletions recalculate totals here, since addLine already recalculates for additions. After
    ''' any add, delete or move, orderer is reset to the list index: deleting the second of three
    ''' lines makes the former third line's orderer 1.
    ''' </summary>
    Private Sub Details_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles Details.ListChanged
        If e.ListChangedType = ComponentModel.ListChangedType.ItemDeleted Then
            Calc()
        End If

        If e.ListChangedType = ComponentModel.ListChangedType.ItemAdded _
                Or e.ListChangedType = ComponentModel.ListChangedType.ItemDeleted _
                Or e.ListChangedType = ComponentModel.ListChangedType.ItemMoved Then
            For Each ln In Details.asList
                ln.orderer = Details.IndexOf(ln)
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Completed quotes never have their rules re-run.
    ''' </summary>
    Public Sub CheckRules()
        If completed Then Exit Sub
        Dim isvc As New InvoiceServices(Me)
        isvc.CheckRules()
    End Sub

    ''' <summary>
    ''' Builds a new list on each access; heading lines are excluded, which is what isValid's "No
    ''' Items" check counts.
    ''' </summary>
    Public ReadOnly Property DetailsWithoutHeadings As List(Of Quotedetail)
        Get
            Dim lst As New List(Of Quotedetail)
            For Each dt In Details
                If dt.is_grouper Then Continue For
                lst.Add(dt)
            Next
            Return lst
        End Get
    End Property

    ''' <summary>
    ''' Runs the full isValid first. A won quote then needs at least one won stock line, and won
    ''' headings or non-stock lines do not count. With the NSI restriction on, any NSI stock line
    ''' blocks transfer.
    ''' </summary>
    Public Function isValidToTransfer() As Boolean
        If Not isValid() Then Return False

        If is_won Then
            Dim nwon As Integer
            For Each ln In Details
                If ln.stockno IsNot Nothing Then
                    If ln.is_won Then nwon += 1
                End If
            Next
            If nwon = 0 Then
                _error = "No Lines Marked Won"
                Return False
            End If
        End If
        If _ddx.Config.getConfigBool("stock.nsi.restrict_to_quote") Then
            For Each ln In Details
                If ln.stockno IsNot Nothing Then
                    If ln.Stock.nsiitem Then
                        _error = String.Format("Can't transfer: contains NSI item '{0}'", ln.description)
                        Return False
                    End If
                End If
            Next
        End If
        Return True
    End Function


    ''' <summary>
    ''' Checks run in order and the first failure sets _error and returns False; completed quotes
    ''' always pass. Only the first rule error is reported, because the loop returns on its first
    ''' item.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()
        If completed Then Return True

        Dim isvc As New InvoiceServices(Me)
        isvc.CheckRules()
        For Each _error In isvc.RulesErrors
            Me._error = _error
            Return False
        Next

        ' Only account quotes ("A") need a customer. The order-number uniqueness check runs only
        ' when the config flag is on, the order number is non-empty and custno is nonzero, and it
        ' passes this quote's number along.
        If quotepaytype = "A" Then
            If custno IsNot Nothing Then
                If _ddx.Config.getConfigBool("customer.order_number.unique") Then
                    If Not String.IsNullOrEmpty(orderno) Then
                        If custno <> 0 Then
                            Dim res = Customer.DbMasterExtended.OrderNumberHasBeenUsed(_ddx, custno, orderno, quoteno)
                            If res.HasBeenUsed Then
                                Me._error = res.GetInUseMessage
                                Return False
                            End If
                        End If
                    End If
                End If
            Else
                Me._error = "Must Select Customer"
                Return False
            End If
        End If

        If DetailsWithoutHeadings.Count = 0 Then
            Me._error = "No Items"
            Return False
        End If

        If taxsystemno Is Nothing Then
            Me._error = "Tax System Empty"
            SetColumnError("taxsystemno", "Tax System Empty")
            Return False
        End If

        ' A failing line reports as "lookupcode:error", for example "X12:" followed by that line's
        ' own error text.
        For Each rl As Quotedetail In Details
            If Not rl.isValid() Then
                Me._error = String.Format("{0}:{1}", rl.lookupcode, rl.Error)
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only acts on a quote not yet won. If no line is already won, every line, headings included,
    ''' is marked won; if any line was won, the lines are left as chosen.
    ''' </summary>
    Public Sub AutoWin()
        If Not Me.is_won Then
            Me.is_won = True
            Dim doneone As Boolean = False
            For Each rl In Details
                If rl.is_won Then
                    doneone = True
                    Exit For
                End If
            Next
            If Not doneone Then
                For Each rl In Details
                    rl.is_won = True
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each invoice line linked to a quote line must have the same inclusive total; lines whose
    ''' link cannot be read are skipped. The invoice total must equal the quote total minus the
    ''' inclusive totals of lines not won. For example, with a quote total of 300 and one unwon line
    ''' of 100, the invoice must total 200.
    ''' </summary>
    Public Sub CheckTransferIntegrity(inv As Invoice.Inv_Invoice)
        inv.Calc()
        Dim no_won_exc As Decimal = 0
        For Each rl As Quotedetail In Me.Details
            If Not rl.is_won Then
                no_won_exc += rl.linetotal_inc
            End If
        Next
        For Each ird As Invoice.Inv_Invoice_Detail In inv.Details
            If ird.is_grouper Then Continue For
            Dim qrl As Quotedetail
            Try
                qrl = ird.Quotedetail
            Catch ex As Exception
                Continue For
            End Try
            If qrl.linetotal_inc <> ird.linetotal_inc Then
                Throw New InvalidBizException(String.Format("Quote to Invoice convertion inconsistancy detected: {0}", qrl.description))
            End If
        Next
        If inv.totalinc <> (total_inc - no_won_exc) Then
            Throw New InvalidBizException(String.Format("Invoice Total ({0:n2}) not equal Quote Total-Lines not won ({1:n2})", inv.totalinc,
                                                        total_inc - no_won_exc))
        End If
    End Sub

    ''' <summary>
    ''' Preconditions are checked in this order: valid, not cash, not already invoiced, the quote
    ''' saved, and every line saved. The invoice is then built from this quote, recalculated,
    ''' validated and checked for integrity before processing.
    ''' </summary>
    Public Overridable Function CompleteByConvertToInvoice(dctx As MelreDorContext) As Invoice.Inv_Invoice
        If Not isValid() Then Throw New InvalidBizException(_error)

        If quotepaytype = "C" Then
            Throw New InvalidBizException("Can't directly invoice cash quote - use transfer instead")
        End If
        If invoiceno > 0 Then Throw New InvalidBizException("Can't convert twice!")
        If quoteno = 0 Then Throw New InvalidBizException("Can't convert unsaved quote")
        Details.Load()
        For Each rl As Quotedetail In Details
            If rl.quotedetailno = 0 Then Throw New InvalidBizException("Detail:Can't convert unsaved quote")
        Next

        Dim inv As New Invoice.Inv_Invoice
        inv.InitFromQuote(dctx, Me)
        inv.Calc()
        If Not inv.isValid() Then Throw New InvalidBizException(inv._error)
        CheckTransferIntegrity(inv)
        Try
            inv.Process()
            Return inv
        Catch ex As Exception
            completed = False
            invoiceno = Nothing
            Throw
        End Try
    End Function

#Region "Si exchange"
    ''' <summary>
    ''' Writes the quote as indented JSON to QUOTE_&lt;quoteno&gt;.sie in the given folder, so quote
    ''' 57 gives QUOTE_57.sie, and returns the path. The customer number is replaced by its code,
    ''' and only stock lines are exported. Each line's stock and unit numbers are replaced by stock
    ''' code, supplier code, barcode and unit name, which the import uses to look them up again.
    ''' </summary>
    Public Function ExportSIE(foldername As String) As String
        Dim dict = _ToDictionary()
        dict("__type") = "quote"
        If Not custno.HasValue Then
            dict("customercode") = Nothing
        Else
            loadCust()
            dict("customercode") = Cust.dbcode
        End If
        Details.Load()
        dict("details") = New List(Of Dictionary(Of String, Object))
        For Each irl As Quotedetail In Details
            Dim rdict = irl._ToDictionary()
            If Not irl.stockno.HasValue Then Continue For
            irl.loadStock()
            rdict("stcode") = irl.Stock.stcode
            rdict("supplierstcode") = irl.Stock.supplierstno
            rdict("barcode") = irl.Stock.barcode

            irl.loadStock_Unit()
            rdict("unit_name") = irl.Stock_Unit.unit_name

            rdict.Remove("stockno")
            rdict.Remove("unitno")
            dict("details").add(rdict)
        Next
        Dim json_str = JsonConvert.SerializeObject(dict, Formatting.Indented)
        Dim fn = IO.Path.Combine(foldername, String.Format("QUOTE_{0}.sie", quoteno))
        Dim sw = IO.File.CreateText(fn)
        sw.Write(json_str)
        sw.Close()
        Return fn
    End Function

    ''' <summary>
    ''' Creates an initialised quote and overlays the file's values on it. The keys removed below
    ''' (number, won and completed flags, edit user, branch, employee) keep the values Init set
    ''' instead of the source's. A malformed file becomes an InvalidBizException, and a type other
    ''' than "quote" is rejected.
    ''' </summary>
    Public Shared Function NewFromImportSIE(ddx As MelreDorContext, fn As String) As Quote
        Dim q As New Quote
        q.Init(ddx)

        Dim sr = IO.File.OpenText(fn)
        Dim json_str = sr.ReadToEnd
        sr.Close()
        Dim dict As Dictionary(Of String, Object)
        Try
            dict = JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(json_str)
        Catch ex As JsonReaderException
            Throw New InvalidBizException(
                "Could not understand file format. Only SI exported quotes are currently supported." & vbCrLf &
                ex.Message())
        End Try
        dict = _SanitizeDictionary(dict)
        dict = q._PrepareExternalDictionary(dict)
        If dict("__type") <> "quote" Then Throw New InvalidBizException("File not a quote")

        dict.Remove("quoteno")
        dict.Remove("is_won")
        dict.Remove("completed")
        dict.Remove("edituser")
        dict.Remove("branchno")
        dict.Remove("employeeno")

        ' The details entry still holds parsed JSON rather than dictionaries; ToString yields its
        ' JSON text, which is parsed again into a list of dictionaries.
        Dim det_lst = JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(dict("details").ToString())
        dict("details") = det_lst
        ' Loading mode is switched on only around the bulk overlay and switched off again before
        ' the customer is set from its code.
        q.__LoadingMode = True
        q._FromDictionary(dict)
        q.__LoadingMode = False
        q.setCust(Customer.Dbmaster.forDbCode(ddx, dict("customercode")))
        For Each rdict In dict("details")
            rdict = Quotedetail._SanitizeDictionary(rdict)
            rdict.Remove("is_won")
            rdict.Remove("quotedetailno")
            rdict.Remove("quoteno")
            rdict.Remove("stock_unit")

            ' Stock and unit are resolved from code and name; if either is not found, a
            ' DatabaseNotFoundException aborts the whole import. The line is initialised from the
            ' resolved stock first, and the file's values are then laid over it.
            Dim stockno = Stock.Stmaster.StocknoNoforStCode(ddx, rdict("stcode"))
            If Not stockno.HasValue Then
                Throw New DatabaseNotFoundException(String.Format("Stock Item with stcode '{0}' not found!", rdict("stcode")))
            End If
            Dim unitno = Stock.Stock_Unit_Price.UnitNoforName(ddx, stockno, rdict("unit_name"))
            If Not unitno.HasValue Then
                Throw New DatabaseNotFoundException(String.Format("Stock Item Unit with name '{0}' not found!", rdict("unit_name")))
            End If
            Dim qrl = New Quotedetail()
            qrl.setQuote(q)
            qrl.Init(ddx, stockno, unitno)
            rdict = qrl._PrepareExternalDictionary(rdict)
            qrl.__LoadingMode = True
            qrl._FromDictionary(rdict)
            qrl.__LoadingMode = False
            q.Details.Add(qrl)
        Next
        ' Appends the source file name to the note, on a new line when a note already exists.
        If String.IsNullOrEmpty(q.nota) Then
            q.nota = "From: " & My.Computer.FileSystem.GetName(fn)
        Else
            q.nota += vbCrLf & " From: " & My.Computer.FileSystem.GetName(fn)
        End If
        Return q
    End Function
#End Region


#Region "Jobcard Integration"
    ''' <summary>
    ''' Setting a jobno that the base rejects with DatabaseNotFoundException does not throw. Instead
    ''' jobno becomes Nothing and the message is kept as the column error, which every assignment
    ''' clears first.
    ''' </summary>
    Public Overrides Property jobno As Integer?
        Get
            Return MyBase.jobno
        End Get
        Set(value As Integer?)
            SetColumnError("jobno", "")
            Try
                MyBase.jobno = value
            Catch ex As DatabaseNotFoundException
                MyBase.jobno = Nothing
                SetColumnError("jobno", ex.Message)
            End Try
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Does nothing without a customer; otherwise reloads the customer and recalculates totals.
    ''' </summary>
    Public Sub RefreshCustomer()
        If Not custno.HasValue Then Return
        loadCust(True)
        Calc()
    End Sub

#Region "Document(digital) Image Support"

    ''' <summary>
    ''' The total image count is the tagged count with a Nothing tag.
    ''' </summary>
    Public Function ImageCount() As Integer
        Return ImageCountTag(Nothing)
    End Function
    Public Function ImageCountTag(tag As String) As Integer
        Return DDimageSupport.ImageCountTag(Me, tag)
    End Function

    ''' <summary>
    ''' The image list is loaded before it is converted to document images.
    ''' </summary>
    Public Overloads Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) Implements IHasDocImage.getDocImages
        Images.Load()
        Return DDimageSupport.getDocImagesHelper(Of Quote_Image)(Images)
    End Function

    Public Overloads Sub saveDocImages(dimgs As System.ComponentModel.BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages
        DDimageSupport.saveDocImagesHelper(Of Quote_Image, Quote)(_ddx, dimgs, Images, Me)
    End Sub

    ''' <summary>
    ''' Creates an image row tied to this quote's context, the given document image and this quote.
    ''' </summary>
    Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim nimg = New Quote_Image
        nimg._ddx = _ddx
        nimg.setDocimg(img)
        nimg.setQuote(Me)
        Return nimg
    End Function
#End Region

    ''' <summary>
    ''' A negative index is clamped to 0, and an empty list gets a plain append. Passing
    ''' Details.Count, as the template copy does, adds the heading at the end.
    ''' </summary>
    Public Function addHeadingLine(insertidx As Integer) As Quotedetail
        Dim d As New Quotedetail
        d.setQuote(Me)
        d._ddx = _ddx
        d.is_grouper = True
        insertidx = Math.Max(0, insertidx)
        If Details.Count = 0 Then
            Details.Add(d)
        Else
            Details.Insert(insertidx, d)
        End If
        Return d
    End Function
    ''' <summary>
    ''' Walks the lines in order. Each heading starts a new group with the next id, and lines before
    ''' the first heading get "" and 0. Example: L1, heading "A", L2, heading "B", L3 gives L1
    ''' ("",0), A and L2 ("A",1), B and L3 ("B",2).
    ''' </summary>
    Public Sub UpdateGroupHeadings()
        Dim current_heading = ""
        Dim current_grpid = 0
        For Each rl In Details
            If rl.is_grouper Then
                current_heading = rl.group_heading
                current_grpid += 1
            End If
            rl.group_heading = current_heading
            rl.Group_ID = current_grpid
        Next
    End Sub

    ''' <summary>
    ''' Returns "-" without a context; otherwise the quote's own currency when one is set, else the
    ''' context's default currency.
    ''' </summary>
    Public ReadOnly Property CurrencyName As String
        Get
            If Me._ddx Is Nothing Then Return "-"
            If Me.currencyno IsNot Nothing Then
                loadCurrency()
                Return Me.Currency.description
            Else
                Return _ddx.DefaultCurrency.description
            End If
        End Get
    End Property
    Public ReadOnly Property CurrencyCode As String
        Get
            If Me._ddx Is Nothing Then Return "-"
            If Me.currencyno IsNot Nothing Then
                loadCurrency()
                Return Me.Currency.iso_currency_code
            Else
                Return _ddx.DefaultCurrency.iso_currency_code
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only quotes with a customer are filled, and only empty address texts are filled. The linked
    ''' address record is preferred over the customer's default address, and delivery finally falls
    ''' back to the billing text set just above.
    ''' </summary>
    Public Sub AutoFillAddressForReport()
        If Not Me.custno.HasValue Then Exit Sub
        If String.IsNullOrEmpty(Me.customer_address) Then
            If Me.customer_billing_addressno.HasValue Then
                customer_address = Me.Customer_Billing_Address.asString()
            Else
                If Me.Cust.BillingAddress IsNot Nothing Then
                    customer_address = Me.Cust.BillingAddress.asString()
                End If
            End If
        End If
        If String.IsNullOrEmpty(Me.customer_delivery_address) Then
            If Me.customer_delivery_addressno.HasValue Then
                customer_delivery_address = Me.Customer_Delivery_Address_Object.asString()
            Else
                If Me.Cust.DeliveryAddress IsNot Nothing Then
                    customer_delivery_address = Me.Cust.DeliveryAddress.asString()
                Else
                    customer_delivery_address = customer_address
                End If
            End If
        End If
    End Sub
End Class
End Namespace
