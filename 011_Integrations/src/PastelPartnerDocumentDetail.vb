' Imports document line rows from the ACCHISTL source into local line records for invoices,
' recurring invoices, credit notes, goods receiving, returns to supplier, quotes and sales orders.
' Run first finds or creates the SERVICE stock item and keeps it in _service. It then hands each
' delivered row's split fields to ImportHeaders along with a row number. ImportHeaders fills an
' ACCHISTL, skips rows already mapped, normalises the document type and calls one Import method if
' that document kind is enabled in Importer. Each Import method attaches the line to an
' already-mapped parent document, resolves its stock item, copies prices, quantities and VAT, and
' saves it through the context.
Imports melredor
Imports AppCore
Imports System.Data.SqlClient
Imports System.Threading

Public Class PastelPartnerDocumentDetail
    Inherits PastelPartnerBase

    Private _Name As String
    ''' <summary>
    ''' Stock item used for any line whose product code is blank or has no local mapping. Run sets
    ''' it before any row is imported, so every Import method depends on Run having been called
    ''' first.
    ''' </summary>
    Private _service As Stock.Stmaster

    Public Sub New()
        Me.Name = "Document Detail"
    End Sub

    Public Overrides Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            Me._Name = value
        End Set
    End Property

    ''' <summary>
    ''' Saves one invoice line. A row whose document number has no mapped invoice is silently
    ''' dropped, so invoice headers must already be imported before their lines.
    ''' </summary>
    Private Sub ImportInvoiceDetail(ByRef ddx As MelreDorContext, ByRef row As ACCHISTL)
        If hasLocalID(Of Invoice.Inv_Invoice)(row.DocumentNumber) = False Then Exit Sub

        Dim detail As New Invoice.Inv_Invoice_Detail
        detail._ddx = ddx
        ' Called right after the context is attached and before any field is set, so every
        ' assignment below happens while suspended.
        detail.SuspendPropertyChangeEvent()

        detail.invoiceno = getLocalID(Of Invoice.Inv_Invoice)(row.DocumentNumber)
        ' A null or empty code, or a code of a single apostrophe, falls back to the service item.
        ' A code with no local stock mapping falls back the same way, so every line ends up with
        ' some stock item.
        If String.IsNullOrEmpty(row.ProductCode) Or row.ProductCode = "'" Then
            detail.setStock(_service)
        Else

            If hasLocalID(Of Stock.Stmaster)(row.ProductCode) Then
                detail.stockno = getLocalID(Of Stock.Stmaster)(row.ProductCode)
            Else
                detail.setStock(_service)
            End If
        End If

        ' The stock reference is fixed above before loadStock runs, and detail.Stock is read only
        ' after it, here for the main unit.
        detail.loadStock()
        detail.stock_unitno = detail.Stock.main_unitno
        detail.description = row.Description
        ' The source holds a whole-number percentage while the line holds a fraction: 15 becomes
        ' 15 / 100 = 0.15.
        detail.discount_perc = row.DiscountPercentage / 100

        detail.costprice = row.CostPrice

        detail.quantity = row.Qty

        detail.unitprice_exc = row.UnitPrice
        detail.unitprice_inc = row.InclusivePrice

        ' Only a positive tax type sets VAT. A mapped VAT type is used when one exists, otherwise
        ' the context's normal output type. With a tax type of 0 the VAT amount and type stay as
        ' the new line left them.
        If row.TaxType > 0 Then
            detail.vatamount = row.TaxAmount

            If hasLocalID(Of Common.C_Vattable)(row.TaxType) Then
                detail.setVattype(getLocalObject(Of Common.C_Vattable)(ddx, row.TaxType))
            Else
                detail.vattypeno = Common.C_Vattable.NormalOutput(ddx).vatno
            End If

        End If

        detail.Calc()

        ' Assigned after Calc so it copies the line total that Calc leaves in linetotal_exc.
        detail.linetotal_exc_min_totaldisc = detail.linetotal_exc

        ddx.Save(detail)

    End Sub

    ''' <summary>
    ''' Same steps as an invoice line, but against the recurring invoice mapping. It adds a lookup
    ''' code, has a fuller VAT fallback, does not copy the cost price, and does not set
    ''' linetotal_exc_min_totaldisc.
    ''' </summary>
    Private Sub ImportInvoiceRecurringDetail(ByRef ddx As MelreDorContext, ByRef row As ACCHISTL)
        If hasLocalID(Of Invoice.Inv_Recur_Invoice)(row.DocumentNumber) = False Then Exit Sub

        Dim detail As New Invoice.Inv_Recur_Invoice_Detail
        detail._ddx = ddx
        detail.SuspendPropertyChangeEvent()

        detail.recurinvoiceno = getLocalID(Of Invoice.Inv_Recur_Invoice)(row.DocumentNumber)
        If String.IsNullOrEmpty(row.ProductCode) Or row.ProductCode = "'" Then
            detail.setStock(_service)
        Else

            If hasLocalID(Of Stock.Stmaster)(row.ProductCode) Then
                detail.stockno = getLocalID(Of Stock.Stmaster)(row.ProductCode)
            Else
                detail.setStock(_service)
            End If
        End If

        detail.loadStock()
        detail.stock_unitno = detail.Stock.main_unitno

        ' The row's product code is used unless it is null or empty, in which case the stock code
        ' is used. A blank code on a service line therefore yields "SERVICE".
        detail.lookupcode = AppCore.Utils.coalesceEmpty(row.ProductCode, detail.Stock.stcode)
        detail.description = row.Description
        detail.discount_perc = row.DiscountPercentage / 100

        detail.quantity = row.Qty

        detail.unitprice_exc = row.UnitPrice
        detail.unitprice_inc = row.InclusivePrice

        If row.TaxType > 0 Then
            detail.vatamount = row.TaxAmount

            If hasLocalID(Of Common.C_Vattable)(row.TaxType) Then
                detail.setVattype(getLocalObject(Of Common.C_Vattable)(ddx, row.TaxType))
            Else
                detail.vattypeno = Common.C_Vattable.NormalOutput(ddx).vatno

            End If
        ElseIf row.UnitPrice = row.InclusivePrice Then
            detail.vattypeno = Common.C_Vattable.NotApplicable(ddx).vatno
        Else
            ' The stock item's sales VAT type is used if it has one, otherwise the context's
            ' normal output type.
            detail.vattypeno = AppCore.Utils.coalesce(detail.Stock.vatnosales, Common.C_Vattable.NormalOutput(ddx).vatno)

        End If

        detail.Calc()

        ddx.Save(detail)

    End Sub

    ''' <summary>
    ''' Mirrors the invoice line exactly, but is keyed on the credit note mapping and saved as a
    ''' credit note detail.
    ''' </summary>
    Private Sub ImportCreditNoteDetail(ByRef ddx As MelreDorContext, ByRef row As ACCHISTL)
        If hasLocalID(Of Invoice.Inv_Creditnote)(row.DocumentNumber) = False Then Exit Sub

        Dim detail As New Invoice.Inv_Creditnote_Detail
        detail._ddx = ddx
        detail.SuspendPropertyChangeEvent()

        detail.creditnoteno = getLocalID(Of Invoice.Inv_Creditnote)(row.DocumentNumber)
        If String.IsNullOrEmpty(row.ProductCode) Or row.ProductCode = "'" Then
            detail.setStock(_service)
        Else

            If hasLocalID(Of Stock.Stmaster)(row.ProductCode) Then
                detail.stockno = getLocalID(Of Stock.Stmaster)(row.ProductCode)

            Else
                detail.setStock(_service)
            End If
        End If

        detail.loadStock()
        detail.stock_unitno = detail.Stock.main_unitno
        detail.description = row.Description
        detail.discount_perc = row.DiscountPercentage / 100

        detail.costprice = row.CostPrice

        detail.quantity = row.Qty

        detail.unitprice_exc = row.UnitPrice
        detail.unitprice_inc = row.InclusivePrice

        If row.TaxType > 0 Then
            detail.vatamount = row.TaxAmount

            If hasLocalID(Of Common.C_Vattable)(row.TaxType) Then
                detail.setVattype(getLocalObject(Of Common.C_Vattable)(ddx, row.TaxType))
            Else
                detail.vattypeno = Common.C_Vattable.NormalOutput(ddx).vatno
            End If

        End If


        detail.Calc()

        detail.linetotal_exc_min_totaldisc = detail.linetotal_exc

        ddx.Save(detail)

    End Sub


    ''' <summary>
    ''' Saves a goods receiving line against the mapped goods receiving document. It uses the line's
    ''' unit, VAT and quantity-arrived fields instead of the invoice field names.
    ''' </summary>
    Private Sub ImportGRVDetail(ByRef ddx As MelreDorContext, ByRef row As ACCHISTL)
        If hasLocalID(Of Stock.St_Goods_Receiving)(row.DocumentNumber) = False Then Exit Sub


        Dim detail As New Stock.St_Goods_Receiving_Detail
        detail._ddx = ddx
        detail.SuspendPropertyChangeEvent()

        detail.grvno = getLocalID(Of Stock.St_Goods_Receiving)(row.DocumentNumber)
        If String.IsNullOrEmpty(row.ProductCode) Or row.ProductCode = "'" Then
            detail.setStock(_service)
        Else
            If hasLocalID(Of Stock.Stmaster)(row.ProductCode) Then
                detail.stockno = getLocalID(Of Stock.Stmaster)(row.ProductCode)
            Else
                detail.setStock(_service)
            End If
        End If

        detail.loadStock()
        detail.unitno = detail.Stock.main_unitno

        detail.description = row.Description
        detail.discount_perc = row.DiscountPercentage / 100

        detail.costprice = row.CostPrice

        If row.TaxType > 0 Then
            detail.vat_amount = row.TaxAmount
            ' Unlike the invoice paths, the VAT type comes straight from the mapping with no
            ' fallback to a default VAT type.
            detail.vatno = getLocalID(Of Common.C_Vattable)(row.TaxType)

        End If

        detail.quantity_arrived = row.Qty
        detail.unit_price_exc = row.UnitPrice
        detail.currency_amount_exc = row.UnitPrice  'assume that the local currency is the currency

        detail.unit_price_inc = row.InclusivePrice

        detail.Calc()

        ddx.Save(detail)

    End Sub

    ''' <summary>
    ''' Builds exactly the same goods receiving detail as ImportGRVDetail. Supplier invoice rows
    ''' therefore land as lines on the goods receiving document mapped from the same document
    ''' number.
    ''' </summary>
    Private Sub ImportGRVSuppInvDetail(ByRef ddx As MelreDorContext, ByRef row As ACCHISTL)
        If hasLocalID(Of Stock.St_Goods_Receiving)(row.DocumentNumber) = False Then Exit Sub


        Dim detail As New Stock.St_Goods_Receiving_Detail
        detail._ddx = ddx
        detail.SuspendPropertyChangeEvent()

        detail.grvno = getLocalID(Of Stock.St_Goods_Receiving)(row.DocumentNumber)
        If String.IsNullOrEmpty(row.ProductCode) Or row.ProductCode = "'" Then
            detail.setStock(_service)
        Else
            If hasLocalID(Of Stock.Stmaster)(row.ProductCode) Then
                detail.stockno = getLocalID(Of Stock.Stmaster)(row.ProductCode)
            Else
                detail.setStock(_service)
            End If
        End If

        detail.loadStock()
        detail.unitno = detail.Stock.main_unitno

        detail.description = row.Description
        detail.discount_perc = row.DiscountPercentage / 100

        detail.costprice = row.CostPrice

        If row.TaxType > 0 Then
            detail.vat_amount = row.TaxAmount
            detail.vatno = getLocalID(Of Common.C_Vattable)(row.TaxType)

        End If

        detail.quantity_arrived = row.Qty
        detail.unit_price_exc = row.UnitPrice
        detail.currency_amount_exc = row.UnitPrice  'assume that the local currency is the currency

        detail.unit_price_inc = row.InclusivePrice

        detail.Calc()

        ddx.Save(detail)

    End Sub

    ''' <summary>
    ''' Saves a return-to-supplier line. It takes VAT the same way as the goods receiving paths and
    ''' adds a sending warehouse.
    ''' </summary>
    Private Sub ImportRTSDetail(ByRef ddx As MelreDorContext, ByRef row As ACCHISTL)
        If hasLocalID(Of Stock.St_Return_To_Supplier)(row.DocumentNumber) = False Then Exit Sub

        Dim detail As New Stock.St_Return_To_Supplier_Detail
        detail._ddx = ddx
        detail.SuspendPropertyChangeEvent()

        detail.rtsno = getLocalID(Of Stock.St_Return_To_Supplier)(row.DocumentNumber)

        If String.IsNullOrEmpty(row.ProductCode) Or row.ProductCode = "'" Then
            detail.setStock(_service)
        Else
            If hasLocalID(Of Stock.Stmaster)(row.ProductCode) Then
                detail.stockno = getLocalID(Of Stock.Stmaster)(row.ProductCode)
            Else
                detail.setStock(_service)
            End If
        End If


        detail.loadStock()
        detail.unitno = detail.Stock.main_unitno

        detail.description = row.Description
        detail.discount_perc = row.DiscountPercentage / 100

        detail.costprice = row.CostPrice

        If row.TaxType > 0 Then
            detail.vat_amount = row.TaxAmount
            detail.vatno = getLocalID(Of Common.C_Vattable)(row.TaxType)

        End If

        detail.quantity = row.Qty
        detail.unit_price_exc = row.UnitPrice
        detail.unit_price_inc = row.InclusivePrice

        ' The source row carries no warehouse here, so the context's default warehouse is used for
        ' every returned line.
        detail.sending_warehouseno = ddx.DefaultWarehouseno

        detail.Calc()

        ddx.Save(detail)

    End Sub

    ''' <summary>
    ''' Saves a quote line. It takes VAT from the mapping directly when the tax type is positive,
    ''' with no default VAT type otherwise.
    ''' </summary>
    Private Sub ImportQuoteDetail(ByRef ddx As MelreDorContext, ByRef row As ACCHISTL)
        If hasLocalID(Of Quote.Quote)(row.DocumentNumber) = False Then Exit Sub


        Dim detail As New Quote.Quotedetail
        detail._ddx = ddx
        detail.SuspendPropertyChangeEvent()

        detail.quoteno = getLocalID(Of Quote.Quote)(row.DocumentNumber)

        If String.IsNullOrEmpty(row.ProductCode) Or row.ProductCode = "'" Then
            detail.setStock(_service)
        Else

            If hasLocalID(Of Stock.Stmaster)(row.ProductCode) Then
                detail.stockno = getLocalID(Of Stock.Stmaster)(row.ProductCode)
            Else
                detail.setStock(_service)
            End If
        End If

        ' Taken straight from the row, so a blank or apostrophe code stays as it is even when the
        ' service item was chosen above.
        detail.lookupcode = row.ProductCode
        detail.loadStock()
        detail.unitno = detail.Stock.main_unitno

        detail.description = row.Description
        detail.discount_perc = row.DiscountPercentage / 100

        detail.costprice = row.CostPrice

        If row.TaxType > 0 Then
            detail.vatamount = row.TaxAmount
            detail.vattypeno = getLocalID(Of Common.C_Vattable)(row.TaxType)

        End If

        detail.quantity = row.Qty
        detail.unitprice_exc = row.UnitPrice
        detail.unitprice_inc = row.InclusivePrice

        ddx.Save(detail)

    End Sub

    ''' <summary>
    ''' Same shape as the quote line, keyed on the sales order mapping.
    ''' </summary>
    Private Sub ImportSalesOrderDetail(ByRef ddx As MelreDorContext, ByRef row As ACCHISTL)
        If hasLocalID(Of Quote.Qu_Sales_Order)(row.DocumentNumber) = False Then Exit Sub


        Dim detail As New Quote.Qu_Sales_Order_Detail
        detail._ddx = ddx
        detail.SuspendPropertyChangeEvent()

        detail.salesorderno = getLocalID(Of Quote.Qu_Sales_Order)(row.DocumentNumber)

        If String.IsNullOrEmpty(row.ProductCode) Or row.ProductCode = "'" Then
            detail.setStock(_service)
        Else

            If hasLocalID(Of Stock.Stmaster)(row.ProductCode) Then
                detail.stockno = getLocalID(Of Stock.Stmaster)(row.ProductCode)
            Else
                detail.setStock(_service)
            End If
        End If

        detail.lookupcode = row.ProductCode

        detail.loadStock()
        detail.unitno = detail.Stock.main_unitno

        detail.description = row.Description
        detail.discount_perc = row.DiscountPercentage / 100

        detail.costprice = row.CostPrice

        If row.TaxType > 0 Then
            detail.vatamount = row.TaxAmount
            detail.vattypeno = getLocalID(Of Common.C_Vattable)(row.TaxType)

        End If

        detail.quantity = row.Qty
        detail.unitprice_exc = row.UnitPrice
        detail.unitprice_inc = row.InclusivePrice


        ddx.Save(detail)

    End Sub

    ''' <summary>
    ''' Handles one delivered row: fills the struct, normalises the type, dispatches to at most one
    ''' Import method, then records the row number as done.
    ''' </summary>
    Private Sub ImportHeaders(ByRef ddx As MelreDorContext, ByRef bits() As String, ByVal idx As Integer)
        Dim row As New ACCHISTL

        PastelPartner.FillStruct(bits, row)

        ' A row number that is already mapped was handled on an earlier run and is skipped before
        ' any type handling.
        If hasLocalID(Of ACCHISTL)(idx) Then Exit Sub

        Dim is_preorder As Boolean = False
        Dim is_regular As Boolean = False

        ' Types are offset in bands. 103 becomes 3 and is marked pre-order, 203 becomes 3 and is
        ' marked regular. 200 lands in this first band and becomes 100. After this step the value
        ' is at most 100, so the next check cannot also fire.
        If row.DocumentType >= 100 And row.DocumentType <= 200 Then
            'pre-orders
            row.DocumentType = row.DocumentType - 100
            is_preorder = True
        End If

        If row.DocumentType > 200 Then
            row.DocumentType = row.DocumentType - 200
            is_regular = True
        End If

        ' Only invoices use the regular flag, choosing the recurring invoice path. Any other type,
        ' or a type whose Importer option is off, imports nothing.
        Select Case row.DocumentType
            Case PastelPartnerDocument.DocumentType.Invoice
                If Importer.option_Invoice Then
                    If is_regular Then
                        ImportInvoiceRecurringDetail(ddx, row)
                    Else
                        ImportInvoiceDetail(ddx, row)
                    End If
                End If
            Case PastelPartnerDocument.DocumentType.CreditNote
                If Importer.option_CreditNote Then ImportCreditNoteDetail(ddx, row)
            ' Goods received notes and supplier invoices share the single GRV option and are split
            ' on the normalised type.
            Case PastelPartnerDocument.DocumentType.GRN, PastelPartnerDocument.DocumentType.SupplierInvoice
                If Importer.option_GRV Then
                    If row.DocumentType = PastelPartnerDocument.DocumentType.GRN Then
                        ImportGRVDetail(ddx, row)
                    Else
                        ImportGRVSuppInvDetail(ddx, row)
                    End If

                End If
            Case PastelPartnerDocument.DocumentType.Quotation
                If Importer.option_Quotes Then ImportQuoteDetail(ddx, row)
            Case PastelPartnerDocument.DocumentType.SalesOrder
                If Importer.option_SalesOrder Then ImportSalesOrderDetail(ddx, row)
            Case PastelPartnerDocument.DocumentType.RTS
                If Importer.option_RTS Then ImportRTSDetail(ddx, row)
        End Select

        ' Reached for every row not skipped above, including rows that imported nothing. A later
        ' run therefore skips them even if an option has since been switched on.
        setMapping(Of ACCHISTL)(idx, 1)
    End Sub

    ''' <summary>
    ''' Prepares the shared service item, then imports every ACCHISTL row through the delivery
    ''' callback.
    ''' </summary>
    Public Overrides Sub Run(ByVal ddx As melredor.MelreDorContext)
        ' Looked up by stock code first; a new item is built and saved only when none exists, so
        ' repeated runs reuse one item.
        _service = Stock.Stmaster.findByStCode(ddx, "SERVICE")
        If _service Is Nothing Then

            _service = New melredor.Stock.Stmaster
            _service.Init(ddx)
            _service.stcode = "SERVICE"
            _service.description1 = _service.stcode
            _service.barcode = _service.stcode
            ' Group and supplier are both resolved by the name "SERVICE" through their own lookup
            ' helpers.
            _service.groupno = Stock.Stgroups.forName(ddx, "SERVICE", Nothing).groupno
            _service.supplierno = Supplier.Crmaster.forSupplierCode(ddx, "SERVICE", True).creditorno

            _service.supplierstno = _service.stcode
            _service.serviceitem = True

            ddx.Save(_service)
        End If


        ' Each row takes its number from an atomic increment before its import, so the first row is 1
        ' and no two rows share a number.
        Dim idx As Integer = 0
        ' Each delivered row's split fields go to ImportHeaders on the context passed to the
        ' callback rather than the outer one.
        DeliverP(ddx, "ACCHISTL", Sub(tddx As MelreDorContext, ByRef bits() As String)
                                      Dim rowIdx As Integer = Threading.Interlocked.Increment(idx)
                                      ImportHeaders(tddx, bits, rowIdx)
                                  End Sub, True, False)
    End Sub

    ''' <summary>
    ''' Holds one source line as filled by PastelPartner.FillStruct from the split fields. The
    ''' import methods read DocumentType, DocumentNumber, ProductCode, TaxType, DiscountPercentage,
    ''' Description, CostPrice, Qty, UnitPrice, InclusivePrice and TaxAmount.
    ''' </summary>
    Public NotInheritable Class ACCHISTL
        Public UserID As Byte
        ''' <summary>
        ''' Arrives with the pre-order and regular band offsets. ImportHeaders overwrites it with
        ''' the normalised value before dispatch.
        ''' </summary>
        Public DocumentType As Integer
        Public DocumentNumber As String
        Public ProductCode As String
        Public CustomerCode As String
        Public SalesmanCode As String
        Public SearchType As Byte
        Public Period As Integer
        Public [Date] As System.DateTime
        Public Unit As String
        Public TaxType As Integer
        Public DiscountType As Integer
        ''' <summary>
        ''' A whole-number percentage; each Import method divides it by 100 before storing it on the
        ''' line.
        ''' </summary>
        Public DiscountPercentage As Integer
        Public Description As String
        Public CostPrice As Decimal
        Public Qty As Decimal
        Public UnitPrice As Decimal
        Public InclusivePrice As Decimal
        Public FCurrUnitPrice As Decimal
        Public FCurrInclPrice As Decimal
        Public TaxAmount As Decimal
        Public FCurrTaxAmount As Decimal
        Public DiscountAmount As Decimal
        Public FCDiscountAmount As Decimal
        Public CostCode As String
        Public DateTime As String
        Public WhichUserDef As String
        Public Physical As Boolean
        Public Fixed As Boolean
        Public ShowQty As Boolean
        Public LinkNum As Integer
        Public LinkedNum As Integer
        Public GRNQty As Decimal
        Public LinkID As Integer
        Public MultiStore As String
        Public IsTMBLine As Boolean

        '1.24 structure
        Public LinkDocumentType As Integer
        Public LinkDocumentNumber As String
        Public Exported As Boolean
        Public ExportRef As String
        Public ExportNum As Long
        Public QtyLeft As Decimal
        Public CaseLotCode As String
        Public CaseLotQty As Decimal
        Public CaseLotRatio As Decimal

    End Class

End Class
