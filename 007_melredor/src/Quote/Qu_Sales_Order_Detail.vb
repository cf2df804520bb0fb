' Business logic for a sales order line. A line is built from a stock item, a quote line or an
' invoice line, or filled from a transport dictionary. Reset and ResetPrice set its price, VAT,
' discount, cost and warehouse from the stock item and the parent order, and a PropertyChanged
' handler keeps the inclusive and exclusive prices in step. Allocation figures come from warehouse
' stock, cached database sums over other open orders, and the other lines of the loaded order.
' After a save or delete, the item's reserved levels are recalculated in a separate context.
' Callers must attach the parent order before Reset runs, because pricing reads it.
Imports System.ComponentModel
Imports AppCore
Imports melredor.Capex
Imports melredor.Common.C_Serials
Imports melredor.Stock
Imports melredor.Utils
Imports BunnyBase
Imports melredor.Ledger
Imports melredor.Invoice

Namespace Quote
Public Class Qu_Sales_Order_Detail
    Inherits DD.Quote.Qu_Sales_Order_Detail
    Implements IDetailObject(Of Qu_Sales_Order)
    Implements IStockRelatedDetail
    Implements ITransportable
    Implements ITransportableDictionary

    ''' <summary>
    ''' Serial numbers on the line; loaded in AfterLoad and saved in AfterSave with the line's
    ''' context.
    ''' </summary>
    Public WithEvents Serials As New propSalesOrderSerials(Me)

    ''' <summary>
    ''' Lot rows on the line; loaded and saved alongside Serials, and seeded from the single lotno
    ''' field when a loaded line has none.
    ''' </summary>
    Public WithEvents Lots As New propSalesOrderDetailLots(Me)

    ''' <summary>
    ''' Starts with the line itself, added by Init and again by AfterLoad, so a line that is both
    ''' initialised and loaded appears twice.
    ''' </summary>
    Public Property Extra As New BindingList(Of Qu_Sales_Order_Detail)
    Public Property Group_ID As Integer
    Public Property _temp_rule_triggerno As Integer? = Nothing
    Public Property _temp_rule_triggerline_idx As Integer? = Nothing

    ''' <summary>
    ''' Base setup that the other Init overload and both copy constructors call before setting any
    ''' field: it stores the context that later loads and queries use and starts empty serial and
    ''' lot sets.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Serials.NewMaster()
        Lots.NewMaster()
        Extra.Add(Me)
    End Sub

    ''' <summary>
    ''' Sets up a new line for a stock item; throws before changing anything if the item fails
    ''' validation. Events are suspended while the item, unit and lookup code are set, so the price
    ''' handler does not fire on half-set data. Reset runs after events resume, so the price it sets
    ''' also works out the other price. The quantity is set to 1 last.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext, stockno As Integer, unitno As Integer?)
        Dim sm As Stmaster = ddx.Load(Of Stmaster)(stockno)
        If Not sm.isValid Then
            Throw New InvalidBizException($"Stock Item '{sm.stcode}' Invalid" + vbCrLf + sm._error)
        End If
        SuspendPropertyChangeEvent()
        Init(ddx)
        setStock(sm)
        ' With no unit given, the item's default unit is used.
        If Not unitno.HasValue Then
            unitno = sm.UnitDefaultNo
        End If
        stock_unitno = unitno
        lookupcode = sm.stcode
        ResumePropertyChangeEvent()
        Reset()
        quantity = Decimal.One
    End Sub

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' A sales order line from a quote line: priced by Reset, then the quote's figures win. Nothing
    ''' is allocated.
    ''' </summary>
    Public Sub New(ddx As MelreDorContext, qd As Quotedetail, so As Qu_Sales_Order)
        ' Grouper lines copy only their heading text and flag; no stock, price or warehouse is set
        ' for them.
        MyBase.New
        Init(ddx)
        inv_rule_actionno = qd.inv_rule_actionno
        If qd.is_grouper Then
            description = qd.description
            group_heading = qd.group_heading
            is_grouper = qd.is_grouper
        Else
            stockno = qd.stockno
            ' The order and unit must be set before Reset, which reads the order's tax system,
            ' customer, branch and warehouse and the line's unit.
            setSalesorder(so)
            stock_unitno = qd.stock_unitno
            Reset()
            ' Everything below overrides the defaults Reset has just set, so the quote's quantity,
            ' VAT, discount, price and text win.
            is_return = qd.is_return
            is_tradein = qd.is_tradein
            quantity = qd.quantity
            vattypeno = qd.vattypeno
            discount_perc = qd.discount_perc
            unitprice_exc = qd.unitprice_exc
            description = qd.description
            description_long = qd.description_long
            lookupcode = qd.lookupcode
            ' Without a warehouse on the quote line, the warehouse chosen by Reset stays.
            If qd.sending_warehouseno.HasValue Then sending_warehouseno = qd.sending_warehouseno
            loadStock(False, False)
            ' Only items of this kind take the quote's cost price; all others keep the cost that
            ' ResetPrice worked out.
            If Me.Stock.nsiitem Then costprice = qd.costprice
        End If
    End Sub

    ''' <summary>
    ''' Builds a line from an invoice line. Unlike the quote copy, the whole quantity counts as
    ''' allocated, and the invoice's warehouse is copied even when it is empty.
    ''' </summary>
    Public Sub New(ddx As MelreDorContext, qd As Inv_Invoice_Detail, so As Qu_Sales_Order)
        MyBase.New
        Init(ddx)
        inv_rule_actionno = qd._temp_rule_actionno
        If qd.is_grouper Then
            description = qd.description
            group_heading = qd.group_heading
            is_grouper = qd.is_grouper
        Else
            ''' CODE COPIED FROM  InvoiceServices_Detail.AddForSalesOrderSummaryLine(ddx As MelreDorContext, so As Qu_Sales_Order, qd As Qu_Sales_Order_Detail, Description As String)
            stockno = qd.stockno
            setSalesorder(so)
            stock_unitno = qd.stock_unitno
            Reset()
            quantity = qd.quantity
            quantity_allocated = qd.quantity
            vattypeno = qd.vattypeno
            discount_perc = qd.discount_perc
            unitprice_exc = qd.unitprice_exc
            description = qd.description
            description_long = qd.description_long
            lookupcode = qd.lookupcode
            sending_warehouseno = qd.sending_warehouseno
            loadStock(False, False)
            If Me.Stock.nsiitem Then
                costprice = qd.costprice
            End If
            ' Serials are carried over only when the invoice line has them loaded; AddIfNotExists
            ' skips serial numbers already on this line.
            If qd.Serials.IsLoaded Then
                Serials.Load(Nothing, False)
                For Each serial As Inv_Invoice_Detail_Serial In qd.Serials
                    Serials.AddIfNotExists(serial.serialno)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Brings an existing line in step with an edited invoice line. Stock item and warehouse are
    ''' left as they are and Reset is not called, so the invoice's figures are applied directly over
    ''' the current ones.
    ''' </summary>
    Public Sub UpdateFromInvoiceRow(qd As Inv_Invoice_Detail)
        If qd.is_grouper Then
            Me.description = qd.description
            Me.group_heading = qd.group_heading
            Me.is_grouper = qd.is_grouper
        Else
            Me.stock_unitno = qd.stock_unitno
            Me.quantity = qd.quantity
            Me.quantity_allocated = qd.quantity
            Me.vattypeno = qd.vattypeno
            Me.discount_perc = qd.discount_perc
            Me.unitprice_exc = qd.unitprice_exc
            Me.description = qd.description
            Me.description_long = qd.description_long
            Me.lookupcode = qd.lookupcode
            Me.loadStock(False, False)
            If Me.Stock.nsiitem Then
                Me.costprice = qd.costprice
            End If
            If qd.Serials.IsLoaded Then
                Me.Serials.Load(Nothing, False)
                For Each serial As Inv_Invoice_Detail_Serial In qd.Serials
                    Me.Serials.AddIfNotExists(serial.serialno)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Name of the item's status, or Nothing when there is no item, no status, or any error while
    ''' loading.
    ''' </summary>
    Public ReadOnly Property StockStatusDescription() As String
        Get
            Try
                If stockno.HasValue Then
                    If Stock.statusno.HasValue Then
                        Return Stock.Status.name
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Ordered less invoiced less cancelled, in the line's unit.
    ''' </summary>
    Public ReadOnly Property Quantity_left_to_invoice As Decimal
        Get
            ' Example: quantity 10, invoiced 4, cancelled 1 gives 5. No floor is applied, so
            ' over-invoicing gives a negative value.
            Return quantity - quantity_invoiced - quantity_cancelled
        End Get
    End Property

    ''' <summary>
    ''' The line quantity in base units, as stock levels are kept.
    ''' </summary>
    Public ReadOnly Property QuantityInMainUnit As Decimal
        Get
            ' With no unit the quantity is taken as already in base units. Example: 3 of a unit
            ' holding 12 gives 36.
            If Not stock_unitno.HasValue Then Return quantity
            loadStock_Unit(False, False)
            Return quantity * Stock_Unit.unit_quantity
        End Get
    End Property

    ''' <summary>
    ''' What this line may have allocated: stock on hand in the sending warehouse less job card and
    ''' component reservations (base units, turned into the line's unit), less what other orders
    ''' and this order's other lines hold unpacked there, plus what is already packed for this line.
    ''' Items that hold no stock can have all of it. Never below 0.
    ''' </summary>
    Public Function CalcStockAvailToAllocate() As Decimal
        ' With no item, nothing can be allocated.
        If Not stockno.HasValue Then Return 0
        loadStock(False, False)
        ' Items that hold no stock may be allocated everything still left to invoice.
        If Stock.serviceitem Or Stock.nsiitem Or Stock.is_discount Then Return Quantity_left_to_invoice
        Dim unitqty As Decimal = 1
        If stock_unitno.HasValue Then
            loadStock_Unit(False, False)
            ' A unit quantity of 0 is treated as 1 so the division below cannot fail.
            If Stock_Unit.unit_quantity <> 0 Then unitqty = Stock_Unit.unit_quantity
        End If
        ' Warehouse figures are in base units and are turned into the line's unit here. Example:
        ' 100 in stock, 10 on job cards, 0 as components, unit of 6 gives 90/6 = 15. With 5
        ' allocated and 2 packed on other orders, the result is 12. With 4 allocated and 1 packed
        ' on this order's other lines, it is 9. With 2 already packed on this line, it ends at 11.
        Dim avail As Decimal = (InStock - AllocatedJobcards - AllocatedSalesOrdersWhereThisIsAComponent) / unitqty
        ' Packed quantities are subtracted back out of the allocated ones, since stock already
        ' packed is no longer counted in InStock.
        avail -= (AllocatedOtherSalesOrders - PackedOtherSalesOrders)
        avail -= (AllocatedThisSalesOrderOtherLines - PackedThisSalesOrderOtherLines)
        avail += quantity_packed
        Return Math.Max(0, avail)
    End Function

    ''' <summary>
    ''' A stock line cannot have packed below 0 or more than is left to invoice.
    ''' </summary>
    Public Function isValidPacking() As Boolean
        ' Old errors are cleared first, so a passing check leaves no stale column error behind.
        ClearErrors()
        If is_grouper OrElse Not stockno.HasValue Then Return True
        If quantity_packed < 0 Then
            SetColumnError("quantity_packed", "Packed quantity below 0")
            Return False
        End If
        ' Example: 5 left to invoice and 6 packed fails.
        If quantity_packed > Quantity_left_to_invoice Then
            SetColumnError("quantity_packed", "Packed more than left to invoice")
            Return False
        End If
        Return True
    End Function

    Public ReadOnly Property CompletelyInvoiced As Boolean
        Get
            ' True only at exactly zero; an over-invoiced line with a negative remainder reports
            ' False.
            CompletelyInvoiced = Quantity_left_to_invoice = 0
        End Get
    End Property

    Public ReadOnly Property Quantity_to_Pick As Decimal
        Get
            ' Floored at 0, unlike QtyLeftToPack, which returns the raw difference.
            Return Math.Max(0, quantity_allocated - quantity_packed)
        End Get
    End Property

    ''' <summary>
    ''' Switching this on fills in the allocation the line needs to be invoiced now; switching it
    ''' off leaves the allocation unchanged.
    ''' </summary>
    Public Overrides Property is_invoice_now() As Boolean
        Get
            Return MyBase.is_invoice_now
        End Get
        Set
            MyBase.is_invoice_now = Value
            If Value Then
                If Not stockno.HasValue Then Return

                loadStock(False, False)
                ' When negative stock is allowed by config or by the order, or the item holds no
                ' stock, the full remainder is allocated regardless of stock.
                If Stock.serviceitem Or Stock.nsiitem Or Stock.is_discount _
                                    Or _ddx.Config.Stock_Allow_Negative Or Salesorder.allow_negativestock Then
                    quantity_allocated = Quantity_left_to_invoice
                Else
                    ' An allocation that is already set is kept. Otherwise: with negative stock on
                    ' hand the full remainder is allocated, and with stock on hand the smaller of
                    ' the remainder and what is available. Example: 10 left and 6 available gives
                    ' 6.
                    If quantity_allocated = 0 Then
                        If InStock < 0 Then
                            quantity_allocated = Quantity_left_to_invoice
                        Else
                            quantity_allocated = Math.Min(Quantity_left_to_invoice, StockAvailToAllocate)
                        End If
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reprices the line from its stock item and parent order; throws if the item is invalid. The
    ''' discount is zeroed and then set again by ResetPrice. VAT is set before the price because
    ''' ResetPrice uses vattypeno to choose between the inclusive and exclusive price.
    ''' </summary>
    Public Sub Reset()
        Dim s As Stmaster = Stock
        If (s.isValid = False) Then Throw New InvalidBizException("Stock Item Invalid" + vbCrLf + s._error)
        description = s.description1
        discount_perc = 0
        loadStock_Unit(False, False)
        ResetVAT()
        ResetPrice(False)
        ' The order's warehouse is the default; the item's own default warehouse overrides it.
        sending_warehouseno = Salesorder.sending_warehouseno
        If s.default_warehouseno IsNot Nothing Then
            sending_warehouseno = s.default_warehouseno
        End If
    End Sub

    Private Sub ResetVAT()
        ' The VAT type follows the order's tax system and customer, and whether the line is a
        ' trade-in.
        vattypeno = Stock.VatNoForSale(Salesorder.Taxsystem, Salesorder.Customer, False, is_tradein)
    End Sub

    ''' <summary>
    ''' Only one of the two prices is set here; the PropertyChanged handler works out the other, as
    ''' long as events are not suspended. Price and line discount are looked up for a quantity of 1
    ''' at the order's customer and branch, and the price uses the order's currency_roe_default.
    ''' </summary>
    Public Sub ResetPrice(Optional reload As Boolean = False)
        loadStock(reload, False)
        loadStock_Unit(reload, False)
        Dim s As Stmaster = Stock
        If Stock_Unit_Price.UseInclusive(Stock_Unit, Salesorder.Taxsystem, Salesorder.Customer, vattypeno) Then
            unitprice_inc = s.getPrice_Inc(Stock_Unit, Salesorder.Customer, Salesorder.Branch, 1, Salesorder.currency_roe_default)
        Else
            unitprice_exc = s.getPrice_Exc(Stock_Unit, Salesorder.Customer, Salesorder.Branch, 1, Salesorder.currency_roe_default)
        End If
        discount_perc = s.getLineDiscount(Stock_Unit, 1, Salesorder.Customer, Salesorder.Branch)
        Dim cd As Date?
        ' The config value picks the pricing cost; any other value uses the valuation cost.
        If _ddx.Config.getConfigStr("quote.costprice.method", True) = "PRICING" Then
            costprice = Stock.CostForPrice(Nothing, True)
        Else
            costprice = Stock.CostForValue(Nothing, cd)
        End If
        If Salesorder.customerno IsNot Nothing Then
            ' For customers priced on markup over maximum cost, that cost replaces the one above.
            If (Salesorder.Customer.pricing_type = Customer.CustomerPricingTypes.MarkupOnMaxCost) Then costprice = Stock.MaxCostForPrice(Stock_Unit)
        End If

    End Sub

    ''' <summary>
    ''' Attaches the parent order; this must happen before Reset or ResetPrice, which read it.
    ''' </summary>
    Public Sub setParent(ob As Qu_Sales_Order) Implements IDetailObject(Of Qu_Sales_Order).setParent
        Me.setSalesorder(ob)
    End Sub

    ''' <summary>
    ''' A heading line needs nothing; a stock line needs its item and unit.
    ''' </summary>
    Public Function isValid() As Boolean Implements IStockRelatedDetail.isValid
        ' Stops at the first missing field, so only one column error is set at a time.
        ClearErrors()
        If is_grouper Then Return True
        If Not stockno.HasValue Then SetColumnError("stockno", "Stock Item Required") : Return False
        If Not stock_unitno.HasValue Then SetColumnError("stock_unitno", "Unit Required") : Return False
        Return True
    End Function

    Public ReadOnly Property StockAvailToAllocate As Decimal
        Get
            Return CalcStockAvailToAllocate()
        End Get
    End Property

    Private ReadOnly Property AllocatedThisSalesOrderOtherLines As Decimal
        Get
            ' Sums the in-memory lines of the loaded order, so unsaved edits count; 0 when the
            ' order is not loaded.
            If Not isloadedSalesorder() Then Return Decimal.Zero
            AllocatedThisSalesOrderOtherLines = 0
            Dim sod As Qu_Sales_Order_Detail
            For Each sod In Salesorder.Details
                If ((sod.stockno = Me.stockno) And (Me.sending_warehouseno = sod.sending_warehouseno) And (sod IsNot Me)) Then
                    AllocatedThisSalesOrderOtherLines += sod.quantity_allocated
                End If
            Next
        End Get
    End Property

    Private ReadOnly Property PackedThisSalesOrderOtherLines As Decimal
        Get
            If Not isloadedSalesorder() Then Return Decimal.Zero
            PackedThisSalesOrderOtherLines = 0
            Dim sod As Qu_Sales_Order_Detail
            For Each sod In Salesorder.Details
                If ((sod.stockno = Me.stockno) And (Me.sending_warehouseno = sod.sending_warehouseno) And (sod IsNot Me)) Then
                    PackedThisSalesOrderOtherLines += sod.quantity_packed
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' -1 marks the value as not yet read. It is cached for the life of the object, and nothing
    ''' shown clears it when the item or warehouse changes.
    ''' </summary>
    Private _AllocatedOtherSalesOrders As Decimal = -1
    Public ReadOnly Property AllocatedOtherSalesOrders As Decimal
        Get
            If _AllocatedOtherSalesOrders = -1 Then
                Try
                    ' Sums allocations on orders that are neither cancelled nor complete, for this
                    ' item and warehouse, leaving out every row of this order, which the in-memory
                    ' sums above cover. Any error gives 0.
                    _AllocatedOtherSalesOrders = _ddx.getSQLvalue(
                        "select sum(QUANTITY_ALLOCATED) from QU_SALES_ORDER_DETAIL " +
                        "INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO " +
                        "where QU_SALES_ORDER.IS_CANCELLED = 0 AND QU_SALES_ORDER.IS_COMPLETE = 0 AND STOCKNO = @stockno " +
                        "and QU_SALES_ORDER_DETAIL.salesorderno <> @sono AND QU_SALES_ORDER_DETAIL.sending_warehouseno = @sending_warehouseno",
                        New With {.stockno = stockno, .sono = salesorderno, .sending_warehouseno = sending_warehouseno})
                Catch ex As Exception
                    _AllocatedOtherSalesOrders = 0
                End Try
            End If
            Return _AllocatedOtherSalesOrders
        End Get
    End Property

    Private _PackedOtherSalesOrders As Decimal = -1
    Public ReadOnly Property PackedOtherSalesOrders As Decimal
        Get
            If _PackedOtherSalesOrders = -1 Then
                Try
                    ' Same filter as the allocation sum, over packed quantities; any error gives
                    ' 0.
                    _PackedOtherSalesOrders = _ddx.getSQLvalue(
                        "select sum(QUANTITY_PACKED) from QU_SALES_ORDER_DETAIL " +
                        "INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO " +
                        "where QU_SALES_ORDER.IS_CANCELLED = 0 AND QU_SALES_ORDER.IS_COMPLETE = 0 AND STOCKNO = @stockno " +
                        "and QU_SALES_ORDER_DETAIL.salesorderno <> @sono AND QU_SALES_ORDER_DETAIL.sending_warehouseno = @sending_warehouseno",
                        New With {.stockno = stockno, .sono = salesorderno, .sending_warehouseno = sending_warehouseno})
                Catch ex As Exception
                    _PackedOtherSalesOrders = 0
                End Try
            End If
            Return _PackedOtherSalesOrders
        End Get
    End Property

    Private _AllocatedJobcards As Decimal = -1
    Public ReadOnly Property AllocatedJobcards As Decimal
        Get
            If _AllocatedJobcards = -1 Then
                Try
                    ' Cached after the first read; any error gives 0.
                    _AllocatedJobcards = StMasterStatic.CalculateStockReservedJobcard(_ddx, stockno, sending_warehouseno) '' dont exclude Me - we do that on line !
                Catch ex As Exception
                    _AllocatedJobcards = 0
                End Try
            End If
            Return _AllocatedJobcards
        End Get
    End Property

    Private _AllocatedSalesOrdersWhereThisIsAComponent As Decimal = -1
    Public ReadOnly Property AllocatedSalesOrdersWhereThisIsAComponent As Decimal
        Get
            ' When the config does not reserve components, this counts as 0 and no query is run.
            If _ddx IsNot Nothing AndAlso Not _ddx.Config.StockReserveBomComponents Then Return Decimal.Zero
            If _AllocatedSalesOrdersWhereThisIsAComponent = -1 Then
                Try
                    _AllocatedSalesOrdersWhereThisIsAComponent = SalesOrderStockAllocation.CalcAllocatedSalesOrdersWhereThisIsAComponent(_ddx, stockno, sending_warehouseno, salesorderno) '' dont exclude Me - we do that on line !
                Catch ex As Exception
                    _AllocatedSalesOrdersWhereThisIsAComponent = 0
                End Try
            End If
            Return _AllocatedSalesOrdersWhereThisIsAComponent
        End Get
    End Property

    ''' <summary>
    ''' Whole-item figure from the stock record, not tied to the line's warehouse; 0 with no item or
    ''' on error.
    ''' </summary>
    Public ReadOnly Property GlobalStockAvailable As Decimal
        Get
            Try
                If stockno.HasValue Then Return Stock.stock_available
                Return 0
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property GlobalStockUncommited As Decimal
        Get
            Try
                If stockno.HasValue Then Return Stock.Uncommitted
                Return 0
            Catch ex As Exception
                Return 0
            End Try
        End Get

    End Property

    ''' <summary>
    ''' Whole-item quantity on order from the stock record; 0 with no item.
    ''' </summary>
    Public ReadOnly Property OnOrder As Decimal
        Get
            If Not stockno.HasValue Then Return 0
            loadStock(False, False)
            Return Stock.onorder
        End Get
    End Property

    Private _OnOrderAllocatedOtherSalesOrders As Decimal = -1
    Public ReadOnly Property OnOrderAllocatedOtherSalesOrders As Decimal
        Get
            If _OnOrderAllocatedOtherSalesOrders = -1 Then
                Try
                    ' Unlike the other sums, this one leaves out only this line, not this order,
                    ' and has no warehouse filter, so other lines of the same order are counted.
                    ' Any error gives 0.
                    _OnOrderAllocatedOtherSalesOrders = _ddx.getSQLvalue(
                        "select sum(quantity_onorder_allocated) from QU_SALES_ORDER_DETAIL " +
                        "INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO " +
                        "where QU_SALES_ORDER.IS_CANCELLED = 0 AND QU_SALES_ORDER.IS_COMPLETE = 0 AND STOCKNO = @stockno " +
                        "and SALESORDERDETAILNO <> @sodno",
                        New With {.stockno = stockno, .sodno = salesorderdetailno})
                Catch ex As Exception
                    _OnOrderAllocatedOtherSalesOrders = 0
                End Try
            End If
            Return _OnOrderAllocatedOtherSalesOrders
        End Get
    End Property

    Private Sub Qu_Sales_Order_Detail_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' One price set works out the other, with events suspended so it is not worked back.
        If Not vattypeno.HasValue Then Return
        ' The handler needs a VAT type to convert prices, so without one neither price is changed.
        loadVattype(False, False)
        SuspendPropertyChangeEvent()
        If e.PropertyName = "unitprice_inc" Then
            ' Converted with 3 as the third argument, then rounded to at most 6 decimals,
            ' preferring a round number.
            unitprice_exc = AppCore.Utils.SmartRoundPreferRoundNumber(Vattype.ExclusiveFromInclusive(unitprice_inc, False, 3), 6)
        ElseIf e.PropertyName = "unitprice_exc" Or e.PropertyName = "vattypeno" Then
            unitprice_inc = AppCore.Utils.SmartRoundPreferRoundNumber(Vattype.InclusiveFromExclusive(unitprice_exc, False, 3), 6)
        End If
        ResumePropertyChangeEvent()
    End Sub

    ''' <summary>
    ''' Passes straight through to the base field so the line can serve as an IStockRelatedDetail.
    ''' </summary>
    Public Shadows Property stockno() As Integer? Implements IStockRelatedDetail.stockno
        Get
            Return MyBase.stockno
        End Get
        Set
            MyBase.stockno = Value
        End Set
    End Property

    ''' <summary>
    ''' Another name for stock_unitno; reading or writing it acts on the same field.
    ''' </summary>
    Public Property unitno() As Integer?
        Get
            Return stock_unitno
        End Get
        Set
            stock_unitno = Value
        End Set
    End Property

    Public Overrides Property quantity() As Decimal Implements IStockRelatedDetail.quantity
        Get
            Return MyBase.quantity
        End Get
        Set
            MyBase.quantity = Value
        End Set
    End Property

    ''' <summary>
    ''' Drops the cached production run, so the next read of RecipeProdRun builds it again.
    ''' </summary>
    Public Sub ClearRecipeProdRun()
        _run = Nothing
    End Sub

    Private _run As St_Bom_Production_Run
    ''' <summary>
    ''' Built on first read and cached. It is Nothing when there is no item, the item is not a
    ''' recipe item, or the item has no bill of materials.
    ''' </summary>
    Public ReadOnly Property RecipeProdRun As St_Bom_Production_Run
        Get
            If _run IsNot Nothing Then Return _run
            If Not stockno.HasValue Then Return Nothing

            loadStock(False, False)
            If Stock.groupno.HasValue Then Stock.loadGroup(False, False)
            If Not Stock.recipeitem Then Return Nothing
            If Not Stock.bom Then Return Nothing 'item has no recipe

            Dim bom As St_Bill_Of_Material = St_Bill_Of_Material.forStockItem(_ddx, stockno)
            Dim ret As New St_Bom_Production_Run
            ret.Init(_ddx, bom)
            _run = ret
            Return ret
        End Get
    End Property

    Public ReadOnly Property StockReserved() As Decimal
        Get
            Try
                ' Cached per item and warehouse by StMasterStatic; any error gives 0.
                Return StMasterStatic.ReservedCached(_ddx, stockno, sending_warehouseno)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property StockAvailable() As Decimal
        Get
            Try
                Return StMasterStatic.AvailableCached(_ddx, stockno, sending_warehouseno)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property InStock() As Decimal
        Get
            Try
                ' Stock on hand in base units for the line's warehouse, as used by
                ' CalcStockAvailToAllocate and CanBeFilled; any error gives 0.
                Return StMasterStatic.InStockCached(_ddx, stockno, sending_warehouseno)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property CanBeFilled() As Boolean
        Get
            ' Headings and items that hold no stock can always be filled.
            If is_grouper Then Return True
            loadStock(False, False)
            If Stock.serviceitem Then Return True
            If Stock.nsiitem Then Return True
            If Stock.is_discount Then Return True
            If Stock.is_trade_in Then Return True
            ' Both sides are in base units. Example: 30 in stock against 3 units of 12 (36) cannot
            ' be filled.
            If InStock >= QuantityInMainUnit Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Totals are taken from InvoiceServices_Detail so the order works them out the same way as the
    ''' invoice services; grouper lines keep their totals.
    ''' </summary>
    Public Sub Calc()
        If is_grouper Then Return
        Dim d As InvoiceServices_Detail = InvoiceServices_Detail.ForLine(Me)
        linetotal_exc = d.linetotal_exc
        linetotal_inc = d.linetotal_inc
        vatamount = d.VatAmount
    End Sub

    Private Sub Qu_Sales_Order_Detail_AfterDelete() Handles Me.AfterDelete
        UpdateReservedAndStockLevels()
    End Sub

    Private Sub Qu_Sales_Order_Detail_AfterLoad() Handles Me.AfterLoad
        ' Events are suspended so that defaulting the warehouse and adding the lot do not mark the
        ' line changed or set off the price handler.
        SuspendPropertyChangeEvent()
        Serials.Load(_ddx, False)
        Lots.Load(_ddx, False)
        Extra.Add(Me)
        If sending_warehouseno Is Nothing Then sending_warehouseno = _ddx.DefaultWarehouseno
        If lotno IsNot Nothing Then
            ' A line that has a lotno but no lot rows gets one lot row built from its own lot
            ' fields.
            If Lots.Count = 0 Then '' OLD before - from before lots
                Dim lot As Qu_Sales_Order_Lot = Lots.AddNew
                lot.lotno = lotno
                lot.lot_reference = lot_reference
            End If
        End If
        ResumePropertyChangeEvent()
    End Sub

    ''' <summary>
    ''' Set to False to skip the stock level recalculation after save and delete.
    ''' </summary>
    Public Property DoReservedStockLevelsOnSave As Boolean = True

    ''' <summary>
    ''' Recalculates the item's sales order reservation in a new context derived from _ddx, saved in
    ''' its own transaction. A deadlock rolls back and retries with a fresh context, with no limit
    ''' on retries; any other error rolls back and is rethrown. Lines with no stock item, and
    ''' heading lines, are skipped.
    ''' </summary>
    Public Sub UpdateReservedAndStockLevels()
        If Not DoReservedStockLevelsOnSave Then Return
        If is_grouper Then Return
        If stockno Is Nothing Then Exit Sub
        loadStock(False, False)
        Dim done As Boolean = False
        Dim ddx As MelreDorContext
        While Not done
            ddx = newMelreDorContext(_ddx)
            Try
                ddx.BeginSave(False, False, Nothing, Nothing)
                If sending_warehouseno IsNot Nothing Then
                    ' With no warehouse on the line, Nothing is passed as the warehouse.
                    Stock.OnSalesOrder(ddx, sending_warehouseno, 0, Nothing)
                Else
                    Stock.OnSalesOrder(ddx, Nothing, 0, Nothing)
                End If
                ddx.Save(Stock)
                ddx.EndSave(False)
                done = True
            Catch ex As DatabaseDeadlockException
                ddx.RollbackTransaction()
            Catch ex As Exception
                ddx.RollbackTransaction()
                Throw
            End Try
        End While
    End Sub

    Private Sub Qu_Sales_Order_Detail_AfterSave() Handles Me.AfterSave
        ' Serials and lots are written after the line itself, using the line's own context.
        Serials.Save(_ddx)
        Lots.Save(_ddx)
    End Sub

    Private Sub Qu_Sales_Order_Detail_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        ' Runs only when a saved line was modified, keeping reserved levels in step with changed
        ' quantities or warehouses.
        UpdateReservedAndStockLevels()
    End Sub

    ''' <summary>
    ''' Empty string with no item, so the value can be shown directly in a grid.
    ''' </summary>
    Public ReadOnly Property StockBarcode As String
        Get
            If (stockno Is Nothing) Then
                Return ""
            End If
            Return Stock.barcode
        End Get
    End Property
    Public ReadOnly Property StockStCode As String
        Get
            If (stockno Is Nothing) Then
                Return ""
            End If
            Return Stock.stcode
        End Get
    End Property

    Public ReadOnly Property StockBin As String
        Get
            If (stockno Is Nothing) Then
                Return ""
            End If
            ' Empty when the item has no bin.
            If Stock.binno Is Nothing Then Return ""
            Return Stock.Bin.DisplayText
        End Get
    End Property

    ''' <summary>
    ''' The cost price divided by the order's currency_roe_default. Example: cost 100 at 2 gives 50.
    ''' The cost is left as it is when the order is not loaded or that value is 0.
    ''' </summary>
    Public ReadOnly Property CostpriceCurrency As Decimal
        Get
            Dim ret As Decimal
            ret = costprice
            If isloadedSalesorder() AndAlso Salesorder.currency_roe_default <> 0 Then
                ret = costprice / Salesorder.currency_roe_default
            End If
            Return ret
        End Get
    End Property

    Public Property Markup As Decimal
        Get
            ' Markup is measured against the cost in the order's currency, not the stored cost.
            Return UtilPricing.CalcMarkupFromExcl(unitprice_exc, CostpriceCurrency)
        End Get
        Set(markupvalue As Decimal)
            Dim c As Decimal = CostpriceCurrency
            ' Example: cost 50 at markup 20 gives 50 × 120 / 100 = 60, rounded to 2 places and set
            ' as the exclusive price, which also sets the inclusive price through the handler.
            Dim s As Decimal = c * (markupvalue + 100) / 100
            s = SmartRound(s, 2)
            unitprice_exc = s
        End Set
    End Property

    Public Property Margin As Decimal
        Get
            ' Margin is converted from Markup and back, so setting it reprices the line the same
            ' way.
            Return MarkupToMargin(Markup)
        End Get
        Set(value As Decimal)
            Markup = MarginToMarkup(value)
        End Set
    End Property

    ''' <summary>
    ''' Mass of one stock item, not multiplied by the quantity; 0 with no item and -1 on error.
    ''' </summary>
    Public ReadOnly Property Weight() As Decimal
        Get
            Try
                If Not stockno.HasValue Then Return 0
                loadStock(False, False)
                Return Stock.mass_kg
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    Public ReadOnly Property QtyLeftToPack() As Decimal
        Get
            ' Not floored, so it turns negative when more is packed than allocated;
            ' Quantity_to_Pick is the floored form.
            Return quantity_allocated - quantity_packed
        End Get
    End Property


    ''' <summary>
    ''' 0 with no item or no preferred supplier, -1 on error.
    ''' </summary>
    Public ReadOnly Property SupplierStockLevel() As Decimal
        Get
            Try
                If Not stockno.HasValue Then Return 0
                If Stock.PreferredSupplier Is Nothing Then Return 0
                Return Stock.PreferredSupplier.stock_onhand
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    Public ReadOnly Property SendingWarehouseName As String
        Get
            If sending_warehouseno IsNot Nothing Then
                loadSending_Warehouse(False, False)
                Return Sending_Warehouse.name
            Else
                Return Nothing
            End If
        End Get
    End Property

#Region "ITransportable"

    Public Function TransportID() As String Implements ITransportable.TransportID
        ' A line's transport id is its salesorderdetailno.
        Return salesorderdetailno
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Always Nothing, so a received line is never matched to an existing local line.
        Return Nothing
    End Function

#End Region

#Region "ITransportableDictionary"

    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        ' Besides the base fields, the stock item and unit are sent both as ids and as full
        ' dictionaries, so the receiver can create them if it has no match. The VAT type is sent
        ' as an id only.
        Dim d As Dictionary(Of String, Object) = DDbase.TransportDictionary(Me)
        If stockno IsNot Nothing Then
            loadStock(False, False)
            loadStock_Unit(False, False)
            d("[stock.id]") = Stock.TransportID()
            d("[unit.id]") = Stock_Unit.TransportID()
            d("[stock]") = Stock.GetTransportableDictionary()
            d("[unit]") = Stock_Unit.GetTransportableDictionary()
        End If

        If vattypeno IsNot Nothing Then
            d("[vattype.id]") = Vattype.TransportID()
        End If

        Return d
    End Function

    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary

        ' Events stay suspended for the whole load, so setting prices and VAT does not recompute
        ' either price.
        SuspendPropertyChangeEvent()

        BaseLoadFromTransportableDictionary(Of Qu_Sales_Order_Detail)(Me, d)

        If d.ContainsKey("[stock.id]") Then
            ' The item is looked up by its transport id. When there is no local match, it is
            ' created from the sent dictionary and saved before it is attached.
            Me.stockno = New Stmaster().GetLocalIDByTransportID(_ddx, CStr(d("[stock.id]")))
            If Not Me.stockno.HasValue Then
                Dim s As New Stmaster
                s._ddx = _ddx
                s.LoadFromTransportableDictionary(d("[stock]"))
                _ddx.Save(s)
                Me.setStock(s)
            End If
        End If

        If d.ContainsKey("[unit.id]") Then
            Me.unitno = New Stock_Unit_Price().GetLocalIDByTransportID(_ddx, CStr(d("[unit.id]")))
            If Not Me.unitno.HasValue Then
                Dim un As New Stock_Unit_Price
                un._ddx = _ddx
                un.LoadFromTransportableDictionary(d("[unit]"))
                ' A new unit is linked to the local stock item, which must already be set above,
                ' before it is saved.
                un.stockno = Me.stockno
                _ddx.Save(un)
                Me.setStock_Unit(un)
            End If
        End If

        If d.ContainsKey("[vattype.id]") Then
            ' The VAT type is mapped by id only; it is never created.
            Me.vattypeno = New Common.C_Vattable().GetLocalIDByTransportID(_ddx, CStr(d("[vattype.id]")))
        End If

        ' A received line starts with nothing allocated, invoiced or packed, whatever the sender
        ' had.
        quantity_allocated = 0
        quantity_invoiced = 0
        quantity_packed = 0
        ResumePropertyChangeEvent()

    End Sub

#End Region

    ''' <summary>
    ''' Example: 11 available and 5 left to invoice gives 5. This replaces any current allocation,
    ''' even a larger one.
    ''' </summary>
    Public Sub AutoAllocate()
        quantity_allocated = Math.Min(StockAvailToAllocate, Quantity_left_to_invoice)
    End Sub


End Class
End Namespace
