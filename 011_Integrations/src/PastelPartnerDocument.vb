' Imports ACCHISTH rows into local invoices, recurring invoices, credit notes, goods-received
' notes, returns to supplier, quotes and sales orders. Run passes each row to ImportHeaders with a
' unique position number. ImportHeaders parses the row, skips rows it has already handled and rows
' that are too old, and strips type offsets. It then sends the row to one import routine, but only
' if the matching Importer option is on. Each routine saves a new entity through the context and
' maps the source document number to the local number; ExtractModDocref separately turns a type
' and document number into a module code and numeric reference.
Imports melredor
Imports melredor.Invoice
Imports melredor.Customer
Imports melredor.Stock
Imports melredor.Supplier
Imports AppCore

Public Class PastelPartnerDocument : Inherits PastelPartnerBase
    Public Overrides Property Name As String = "Document"

    ''' <summary>
    ''' Picks the module code from the type first, then lets a known document-number prefix (checked
    ''' case-insensitively) override it. For example, type Quotation with number "in0012" starts as
    ''' "QUOTE" but ends as "INV". DocumentNumber must not be Nothing, because ToUpper is called on
    ''' it.
    ''' </summary>
    Shared Function ExtractModDocref(DocumentTypeA As Integer, DocumentNumber As String, GDC As String) As ExtractModDocrefResult
        Dim result As New ExtractModDocrefResult
        Select Case DocumentTypeA
            Case DocumentType.Invoice
                result.Modu = "INV"

            Case DocumentType.CreditNote
                result.Modu = "CRN"

            Case DocumentType.GRN
                result.Modu = "GRV"

            Case DocumentType.SupplierInvoice
                ' Only the exact value "D" gives "INV"; any other GDC, including Nothing, gives
                ' "GRV".
                If GDC = "D" Then
                    result.Modu = "INV"
                Else
                    result.Modu = "GRV"
                End If

            Case DocumentType.RTS
                result.Modu = "RTS"

            Case DocumentType.Quotation
                result.Modu = "QUOTE"

            Case DocumentType.SalesOrder
                result.Modu = "SO"

            Case DocumentType.CreditToSupplier
                result.Modu = "SJ"

            ' Any unlisted type, such as DebitNote or PurchaseOrder, becomes "IMP" unless a prefix
            ' below replaces it.
            Case Else
                result.Modu = "IMP"

        End Select
        ' Prefixes are tested in order and only the first match counts; "GN" and "PN" both map to
        ' "GRV".
        If DocumentNumber.ToUpper.StartsWith("IN") Then
            result.Modu = "INV"
        ElseIf DocumentNumber.ToUpper.StartsWith("IC") Then
            result.Modu = "CRN"
        ElseIf DocumentNumber.ToUpper.StartsWith("GN") Then
            result.Modu = "GRV"
        ElseIf DocumentNumber.ToUpper.StartsWith("PN") Then
            result.Modu = "GRV"
        ElseIf DocumentNumber.ToUpper.StartsWith("PC") Then
            result.Modu = "RTS"
        End If
        result.DocRef = Utils.ExtractNumber(DocumentNumber)
        Return result
    End Function

    ''' <summary>
    ''' Builds an invoice from a header row. Events are suspended before any field is set. A
    ''' customer code that is already mapped gives account type "A" with that customer number;
    ''' otherwise the type is "C" and custno stays unset.
    ''' </summary>
    Private Sub ImportInvoiceHeader(ddx As MelreDorContext, row As ACCHISTH)
        Dim r_inv As New Inv_Invoice()
        r_inv.SuspendPropertyChangeEvent()
        r_inv.note = row.DocumentNumber
        r_inv.is_paid = row.Paid
        r_inv.orderno = row.OrderNumber
        r_inv.invoicedate = row.Date
        ' QuoteClosingDate is used as the invoice due date.
        r_inv.due_date = row.QuoteClosingDate
        If hasLocalID(Of Dbmaster)(row.CustomerCode) Then
            r_inv.invoicetype = "A"
            r_inv.custno = getLocalID(Of Dbmaster)(row.CustomerCode)
        Else
            r_inv.invoicetype = "C"
        End If
        If Not String.IsNullOrEmpty(row.SalesmanCode) Then
            r_inv.repno = PastelPartnerUser.CreateSalesPerson(Me, ddx, row.SalesmanCode)
        End If
        ' Both branches assign the same values, so Exclusive has no effect on the totals: Total
        ' 100 with TotalTax 15 gives 100, 15 and 115.
        If row.Exclusive Then
            r_inv.totalex = row.Total
            r_inv.taxtotal = row.TotalTax
            r_inv.totalinc = row.Total + row.TotalTax
        Else
            r_inv.totalex = row.Total
            r_inv.taxtotal = row.TotalTax
            r_inv.totalinc = row.Total + row.TotalTax
        End If
        ' The full inclusive total is left outstanding, whatever row.Paid says.
        r_inv.due = r_inv.totalinc
        r_inv.memo = row.Message1 & vbCrLf & row.Message2 & vbCrLf & row.Message3
        ' All five delivery lines are joined with CRLF, so blank lines still add separators and
        ' the result always holds four line breaks.
        Dim deliveryAddress As New List(Of String)(New String() {row.DeliveryAddress1, row.DeliveryAddress2, row.DeliveryAddress3, row.DeliveryAddress4, row.DeliveryAddress5})
        r_inv.customer_delivery_address = Join(deliveryAddress.ToArray, vbCrLf)
        r_inv.customer_address = r_inv.customer_delivery_address
        r_inv.customer_name = row.Contact
        r_inv.discount_percent = row.DiscountPercent
        If row.DiscountPercent > 0 Then
            ' The inclusive total is grossed up by the percentage, then the percentage is taken of
            ' that. Worked example: totalinc 115 at 10% gives 115*110/100 = 126.5, then
            ' 126.5*10/100 = 12.65.
            r_inv.discount_amount = (((r_inv.totalinc * (100 + row.DiscountPercent)) / 100) * row.DiscountPercent) / 100
            r_inv.discount_amount = Utils.SmartRound(r_inv.discount_amount, 2)
            r_inv.total_discount_amt = r_inv.discount_amount
            r_inv.total_discount_perc = row.DiscountPercent
        End If
        ddx.Save(r_inv)
        ' The key is the source document number and the value is invoiceno as it stands after
        ' Save.
        setMapping(Of Inv_Invoice)(row.DocumentNumber, r_inv.invoiceno)
    End Sub

    ''' <summary>
    ''' Builds a monthly recurring invoice with interval 1, using the context's default branch and
    ''' tax system. The first run date comes from row.Date and the next run from QuoteClosingDate.
    ''' </summary>
    Private Sub ImportRecurringInvoiceHeader(ddx As MelreDorContext, row As ACCHISTH)
        Dim recinv As New Inv_Recur_Invoice
        recinv.SuspendPropertyChangeEvent()
        recinv.setBranch(ddx.DefaultBranch)
        recinv.setTaxsystem(ddx.DefaultTaxSystem)
        recinv.intervaltype = IntervalTypes.Monthly
        recinv.interval = 1
        recinv.note = row.DocumentNumber
        recinv.orderno = row.OrderNumber
        recinv.next_date = row.QuoteClosingDate
        recinv.begin_date = row.Date
        If hasLocalID(Of Dbmaster)(row.CustomerCode) Then
            recinv.custno = getLocalID(Of Dbmaster)(row.CustomerCode)
        Else
            ' An unmapped customer is looked up by code through Dbmaster.forDbCode, using
            ' row.Contact or "1RECURRING" via coalesceEmpty. The resulting custno is read straight
            ' off the returned record.
            recinv.custno = Dbmaster.forDbCode(ddx, Utils.coalesceEmpty(row.Contact, "1RECURRING")).custno
        End If
        If row.Exclusive Then
            recinv.totalex = row.Total
            recinv.taxtotal = row.TotalTax
            recinv.totalinc = row.Total + row.TotalTax
        Else
            recinv.totalex = row.Total
            recinv.taxtotal = row.TotalTax
            recinv.totalinc = row.Total + row.TotalTax
        End If
        recinv.memo = row.Message1 & vbCrLf & row.Message2 & vbCrLf & row.Message3
        recinv.discount_percent = row.DiscountPercent
        ' Uses the same grossed-up formula as ImportInvoiceHeader, but does not fill the
        ' total_discount fields.
        If row.DiscountPercent > 0 Then
            recinv.discount_amount = (((recinv.totalinc * (100 + row.DiscountPercent)) / 100) * row.DiscountPercent) / 100
            recinv.discount_amount = Utils.SmartRound(recinv.discount_amount, 2)
        End If
        ddx.Save(recinv)
        setMapping(Of Inv_Recur_Invoice)(row.DocumentNumber, recinv.recurinvoiceno)

    End Sub

    ''' <summary>
    ''' Credit notes always get type "A". If the customer code is not mapped, custno stays unset.
    ''' The three messages go to note rather than memo, and only the discount percentage is copied,
    ''' with no amount worked out.
    ''' </summary>
    Private Sub ImportCreditNote(ddx As MelreDorContext, row As ACCHISTH)
        Dim r_inv As New Inv_Creditnote()
        r_inv.SuspendPropertyChangeEvent()
        r_inv.creditnotedate = row.Date
        r_inv.creditnotetype = "A"
        If hasLocalID(Of Dbmaster)(row.CustomerCode) Then
            r_inv.custno = getLocalID(Of Dbmaster)(row.CustomerCode)
        End If
        If row.Exclusive Then
            r_inv.totalex = row.Total
            r_inv.taxtotal = row.TotalTax
            r_inv.totalinc = row.Total + row.TotalTax
        Else
            r_inv.totalex = row.Total
            r_inv.taxtotal = row.TotalTax
            r_inv.totalinc = row.Total + row.TotalTax
        End If
        r_inv.due = r_inv.totalinc
        r_inv.note = row.Message1 & vbCrLf & row.Message2 & vbCrLf & row.Message3
        Dim deliveryAddress As New List(Of String)(New String() {row.DeliveryAddress1, row.DeliveryAddress2, row.DeliveryAddress3, row.DeliveryAddress4, row.DeliveryAddress5})
        r_inv.customer_address = Join(deliveryAddress.ToArray, vbCrLf)
        r_inv.customer_name = row.Contact
        r_inv.discount_percent = row.DiscountPercent
        ddx.Save(r_inv)
        setMapping(Of Inv_Creditnote)(row.DocumentNumber, r_inv.creditnoteno)
    End Sub

    Private Sub ImportGRV(ddx As MelreDorContext, row As ACCHISTH)
        Dim st As New St_Goods_Receiving
        st.SuspendPropertyChangeEvent()
        ' The customer code of a supplier document is resolved through the Crmaster mapping, not
        ' Dbmaster.
        st.supplierno = getLocalID(Of Crmaster)(row.CustomerCode)
        ' The document number is joined to Message1 with no separator, so "GN001" and "Thanks"
        ' become "GN001Thanks".
        st.note = row.DocumentNumber & row.Message1 & vbCrLf & row.Message2 & vbCrLf & row.Message3
        st.supplier_docno = Utils.coalesceEmpty(row.OrderNumber, row.DocumentNumber)
        st.arrived_date = row.Date
        st.supplier_invoice_date = row.Date
        st.completed = True
        st.receiving_warehouseno = ddx.DefaultWarehouseno
        st.supplier_invoice_currency_roe = 1.0
        st.discount_percent = row.DiscountPercent
        If row.Exclusive Then
            st.total_exc = row.Total
            st.total_inc = row.Total + row.TotalTax
        Else
            st.total_exc = row.Total
            st.total_inc = row.Total + row.TotalTax
        End If
        st.__forceInsert = True
        ddx.Save(st)
        setMapping(Of St_Goods_Receiving)(row.DocumentNumber, st.grvno)
    End Sub

    ''' <summary>
    ''' Same as ImportGRV except that supplier_invoice_currency_roe is not set. It maps into
    ''' St_Goods_Receiving under the same key scheme, so a GRN and a supplier invoice with equal
    ''' document numbers share one mapping key.
    ''' </summary>
    Private Sub ImportGRVSuppInvoice(ddx As MelreDorContext, row As ACCHISTH)
        Dim st As New St_Goods_Receiving
        st.SuspendPropertyChangeEvent()
        st.supplierno = getLocalID(Of Crmaster)(row.CustomerCode)
        st.note = row.DocumentNumber & row.Message1 & vbCrLf & row.Message2 & vbCrLf & row.Message3
        st.supplier_docno = Utils.coalesceEmpty(row.OrderNumber, row.DocumentNumber)
        st.arrived_date = row.Date
        st.supplier_invoice_date = row.Date
        st.completed = True
        st.receiving_warehouseno = ddx.DefaultWarehouseno
        st.discount_percent = row.DiscountPercent
        If row.Exclusive Then
            st.total_exc = row.Total
            st.total_inc = row.Total + row.TotalTax
        Else
            st.total_exc = row.Total
            st.total_inc = row.Total + row.TotalTax
        End If
        st.__forceInsert = True
        ddx.Save(st)
        setMapping(Of St_Goods_Receiving)(row.DocumentNumber, st.grvno)
    End Sub

    Private Sub ImportRTS(ddx As MelreDorContext, row As ACCHISTH)
        Dim sts As New St_Return_To_Supplier
        sts.SuspendPropertyChangeEvent()
        ' The return number is the number extracted from the document number, and it is also the
        ' value stored in the mapping.
        sts.rtsno = Utils.ExtractNumber(row.DocumentNumber)
        sts.supplierno = getLocalID(Of Crmaster)(row.CustomerCode)
        sts.note = row.DocumentNumber & row.Message1 & vbCrLf & row.Message2 & vbCrLf & row.Message3
        sts.supplier_docno = Utils.coalesceEmpty(row.OrderNumber, row.DocumentNumber)
        sts.datum = row.Date
        sts.sending_warehouseno = ddx.DefaultWarehouseno
        sts.sent = True
        If row.Exclusive Then
            sts.total_exc = row.Total
            sts.total_inc = row.Total + row.TotalTax
        Else
            sts.total_exc = row.Total
            sts.total_inc = row.Total + row.TotalTax
        End If
        sts.__forceInsert = True
        ddx.Save(sts)
        setMapping(Of St_Return_To_Supplier)(row.DocumentNumber, sts.rtsno)
    End Sub

    ''' <summary>
    ''' Init and quotepaytype run before SuspendPropertyChangeEvent, so those two steps happen while
    ''' events are still active.
    ''' </summary>
    Private Sub ImportQuote(ddx As MelreDorContext, row As ACCHISTH)
        Dim q As New Quote.Quote
        q.Init(ddx)
        q.quotepaytype = "A"
        q.SuspendPropertyChangeEvent()
        ' The quote number is the number extracted from the document number. nota2 gets the order
        ' number, or the document number when coalesceEmpty passes over the order number.
        q.quoteno = Utils.ExtractNumber(row.DocumentNumber)
        q.custno = getLocalID(Of Dbmaster)(row.CustomerCode)
        q.nota = row.DocumentNumber & row.Message1 & vbCrLf & row.Message2 & vbCrLf & row.Message3
        q.datequote = row.Date
        q.datefollowup = row.QuoteClosingDate
        q.nota2 = Utils.coalesceEmpty(row.OrderNumber, row.DocumentNumber)
        If row.Exclusive Then
            q.total_exc = row.Total
            q.total_inc = row.Total + row.TotalTax
        Else
            q.total_exc = row.Total
            q.total_inc = row.Total + row.TotalTax
        End If
        q.__forceInsert = True
        ddx.Save(q)
        setMapping(Of Quote.Quote)(row.DocumentNumber, q.quoteno)
    End Sub

    ''' <summary>
    ''' Follows ImportQuote's pattern for sales orders. The order is always marked complete, and its
    ''' number comes from the document number.
    ''' </summary>
    Private Sub ImportSalesOrder(ddx As MelreDorContext, row As ACCHISTH)
        Dim q As New Quote.Qu_Sales_Order
        q.Init(ddx)
        q.paytype = "A"
        q.SuspendPropertyChangeEvent()
        q.salesorderno = Utils.ExtractNumber(row.DocumentNumber)
        q.customerno = getLocalID(Of Dbmaster)(row.CustomerCode)
        q.note = row.DocumentNumber & row.Message1 & vbCrLf & row.Message2 & vbCrLf & row.Message3
        q.orderdate = row.Date
        q.customer_orderno = Utils.coalesceEmpty(row.OrderNumber, row.DocumentNumber)
        q.is_complete = True
        If row.Exclusive Then
            q.total_exc = row.Total
            q.total_inc = row.Total + row.TotalTax
        Else
            q.total_exc = row.Total
            q.total_inc = row.Total + row.TotalTax
        End If
        q.__forceInsert = True
        ddx.Save(q)
        setMapping(Of Quote.Qu_Sales_Order)(row.DocumentNumber, q.salesorderno)
    End Sub

    ''' <summary>
    ''' Unnumbered members continue the count from Invoice = 3: CreditNote is 4, GRN 7,
    ''' SupplierInvoice 8, RTS 9, CreditToSupplier 10, and UnAdditionalCost3 22.
    ''' </summary>
    Enum DocumentType
        Quotation = 1
        SalesOrder = 2
        Invoice = 3
        CreditNote
        DebitNote
        PurchaseOrder
        GRN
        SupplierInvoice
        RTS
        CreditToSupplier
        InventoryJournal
        InventoryCountVariance
        FinishedGoods
        Components
        AdditionalCost1
        AdditionalCost2
        AdditionalCost3
        UnFinishedGoods
        UnComponents
        UnAdditionalCost1
        UnAdditionalCost2
        UnAdditionalCost3
    End Enum

    ''' <summary>
    ''' Holds ExtractModDocref's output: Modu is the module code string and DocRef is the number
    ''' taken from the document number.
    ''' </summary>
    Class ExtractModDocrefResult
        Public Property Modu As String
        Public Property DocRef As Integer
    End Class

    ''' <summary>
    ''' One parsed row, filled from the split fields by PastelPartner.FillStruct in ImportHeaders.
    ''' </summary>
    Public NotInheritable Class ACCHISTH
        ''' <summary>
        ''' Values above 100 carry offsets that ImportHeaders strips before dispatching.
        ''' </summary>
        Public DocumentType As Int32 '1 Quotation
        '2 Sales_Order 3 Invoice 4 Credit_Note 5 Debit_Note 6 Purch_Order 7 GRN 8 Supp_Invoice 9 RTS
        '10 Credit_To_Supp 11 Inventory_Journal 12 Inventory_Count_Variance 13 Finished_goods 
        '14 Components 18 Un_Finished_Goods 19 Un_Components
        Public DocumentNumber As String
        ''' <summary>
        ''' Resolved through the Dbmaster mapping for customer documents and the Crmaster mapping
        ''' for supplier documents.
        ''' </summary>
        Public CustomerCode As String
        Public [Date] As Date
        Public OrderNumber As String
        Public SalesmanCode As String
        Public UserID As Byte
        Public Exclusive As Boolean
        Public Message1 As String
        Public Message2 As String
        Public Message3 As String
        Public DeliveryAddress1 As String
        Public DeliveryAddress2 As String
        Public DeliveryAddress3 As String
        Public DeliveryAddress4 As String
        Public DeliveryAddress5 As String
        Public Terms As Int32
        Public ExtraCosts As Boolean
        Public CostCode As String
        Public Period As Int32
        ''' <summary>
        ''' Used as the invoice due date, the recurring next date and the quote follow-up date.
        ''' </summary>
        Public QuoteClosingDate As Date
        Public Telephone As String
        Public Fax As String
        Public Contact As String
        Public CurrencyCode As Int32
        Public ExchangeRate As Decimal
        ''' <summary>
        ''' Read as a whole percentage, so 10 means 10%.
        ''' </summary>
        Public DiscountPercent As Decimal
        Public Total As Decimal
        Public FCurrTotal As Decimal
        Public TotalTax As Decimal
        Public FCurrTotalTax As Decimal
        Public TotalCost As Decimal
        Public InvoiceDeleted As String
        Public InvoicePrintStatus As String
        Public Onhold As Boolean
        Public GRNMisc As String
        Public Paid As Boolean
        Public Freight As String
        Public Ship As String
        Public IsTMBDoc As Boolean
        Public Spare As String
        Public Exported As Boolean
        Public ExportRef As String
        Public ExportNum As Int32
    End Class

    ''' <summary>
    ''' Parses the row before checking whether its position idx is already mapped. A mapped position
    ''' returns at once, so a repeated run skips rows it has already handled.
    ''' </summary>
    Private Sub ImportHeaders(ddx As MelreDorContext, bits() As String, idx As Integer)
        Dim row As New ACCHISTH
        PastelPartner.FillStruct(bits, row)
        If hasLocalID(Of ACCHISTH)(idx) Then Exit Sub
        ' Only calendar years are compared: a row dated six years before the current year is
        ' skipped, while one dated five years back is kept, whatever the month.
        Dim yeardiff = Date.Today.Year - row.Date.Year
        If yeardiff > 5 Then Exit Sub
        Dim IsCreditNote = False
        ' Strips the 100 offset, for example 104 becomes 4 (CreditNote). Exactly 200 becomes 100,
        ' which matches no case below.
        If row.DocumentType >= 100 And row.DocumentType <= 200 Then
            row.DocumentType -= 100
            IsCreditNote = True
        End If
        Dim isRecurring = False
        ' Strips the 200 offset and flags the row as recurring, for example 203 becomes 3
        ' (Invoice). Only Invoice reads the flag.
        If row.DocumentType > 200 Then
            row.DocumentType -= 200
            isRecurring = True
        End If
        ' Types without a case, and types whose Importer option is off, import nothing.
        Select Case row.DocumentType
            Case DocumentType.Invoice
                If Importer.option_Invoice Then
                    If isRecurring Then
                        ImportRecurringInvoiceHeader(ddx, row)
                    Else
                        ImportInvoiceHeader(ddx, row)
                    End If
                End If
            Case DocumentType.CreditNote
                If Importer.option_CreditNote Then ImportCreditNote(ddx, row)
            Case DocumentType.GRN
                If Importer.option_GRV Then ImportGRV(ddx, row)
            Case DocumentType.SupplierInvoice
                If Importer.option_GRV Then ImportGRVSuppInvoice(ddx, row)
            Case DocumentType.RTS
                If Importer.option_RTS Then ImportRTS(ddx, row)
            Case DocumentType.Quotation
                If Importer.option_Quotes Then ImportQuote(ddx, row)
            Case DocumentType.SalesOrder
                If Importer.option_SalesOrder Then ImportSalesOrder(ddx, row)
        End Select
        ' Reached whenever the routines return, so rows skipped by type or option are still marked
        ' as handled, and turning an option on later will not pick them up. If an import throws,
        ' this line is not reached and the row is retried on the next run.
        setMapping(Of ACCHISTH)(idx, 1)
    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        ' Each row takes its position from an atomic increment before its import, so positions start
        ' at 1 and no two rows share one; it becomes the mapping key checked in ImportHeaders.
        Dim n As Integer = 0
        ' Each row is imported with the context tddx given to the callback, not with the outer
        ' ddx.
        DeliverP(ddx, "ACCHISTH",
            Sub(tddx, ByRef bits)
                Dim idx As Integer = Threading.Interlocked.Increment(n)
                ImportHeaders(tddx, bits, idx)
            End Sub, True, False)
    End Sub

End Class
