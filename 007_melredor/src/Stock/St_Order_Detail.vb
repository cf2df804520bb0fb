' Represents a purchase order line that keeps its unit, quantities, unit prices, VAT and line
' totals consistent by reacting to its own property changes. It also exposes read-only stock
' figures taken from the stock master, or from the warehouse level when the parent order has a
' warehouse. Lifecycle handlers recalculate stock levels after the line is deleted or modified and
' saved, and save the linked job cards after the line is saved. New lines must go through Init so
' that the context `_ddx` is set before these handlers, isValid or the linked-job lookups run.
Imports System.ComponentModel
Imports AppCore
Imports melredor.DD

Namespace Stock
Public Class St_Order_Detail
    Inherits melredor.DD.Stock.St_Order_Detail
    Implements IDetailObject(Of St_Order)


    ''' <summary>
    ''' Extra starts empty. Init or AfterLoad puts this same line into it, so Extra holds the line
    ''' itself for binding.
    ''' </summary>
    Public Sub New()
        Extra = New BindingList(Of St_Order_Detail)
        LinkedJobs = New propLinkedJobs(Me)
    End Sub

    Public Property Extra As BindingList(Of St_Order_Detail)
    Public Property LinkedJobs As propLinkedJobs

    ''' <summary>
    ''' Recalculates stock levels for this line's stock item using `_ddx`, which Init sets for new
    ''' lines.
    ''' </summary>
    Private Sub St_Order_Detail_AfterDelete() Handles Me.AfterDelete
        StMasterStatic.CalcStockLevels(_ddx, stockno)
    End Sub

    ''' <summary>
    ''' Stores the context used later by the save handlers, stock recalculation and the config
    ''' lookup in isValid. It also adds the line to Extra and prepares the linked-jobs list for a
    ''' new master.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx
        Extra.Add(Me)
        LinkedJobs.NewMaster()
    End Sub

    Dim _selected As Boolean = False
    ''' <summary>
    ''' Raises a change only when the value actually differs. Any raised change also runs the
    ''' PropertyChanged handler below, which ends in Calc when a stock number is set.
    ''' </summary>
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            If _selected <> value Then
                _selected = value
                PropertyHasChanged("Selected")
            End If
        End Set
    End Property

    Private Sub St_Order_Detail_AfterLoad() Handles Me.AfterLoad
        Extra.Add(Me)
    End Sub

    ''' <summary>
    ''' Linked job cards are saved only after the line itself has been saved.
    ''' </summary>
    Private Sub St_Order_Detail_AfterSave() Handles Me.AfterSave
        LinkedJobs.Save(_ddx)
    End Sub

    ''' <summary>
    ''' A blank or whitespace-only description is stored as Nothing. For example, "  " becomes
    ''' Nothing, while Nothing stays as it is.
    ''' </summary>
    Private Sub St_Order_Detail_BeforeSave() Handles Me.BeforeSave
        If String.IsNullOrWhiteSpace(Me.description_long) AndAlso Me.description_long IsNot Nothing Then
            Me.description_long = Nothing '' set string.empty to nothing
        End If
    End Sub

    Private Sub St_Order_Detail_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        StMasterStatic.CalcStockLevels(_ddx, Me.stockno)
    End Sub

    ''' <summary>
    ''' Handles every property change on the line. The order of steps matters: unit and stock sync,
    ''' sign correction, VAT price pairing, quantity conversion, then Calc and the parent order's
    ''' Calc.
    ''' </summary>
    Private Sub St_Order_Detail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        ' When the unit changes, the stock number follows the unit's stock item. The quantity is
        ' then re-expressed in the stock's main unit, rounded to 2 decimals.
        If e.PropertyName = "unitno" Then
            Me.loadUnit(False, False)

            If Me.stockno Is Nothing OrElse Me.stockno <> Me.Unit.stockno Then
                Me.stockno = Me.Unit.stockno
            End If
            loadStock(False, False)
            stock.loadMain_Unit(False, False)

            Me.quantity_mainunit = Stock_Unit_Price.convertFromQtyTo(Me.Unit, Me.quantity, stock.Main_Unit, 2)

        End If


        ' Every later step needs the stock item, so a line without a stock number stops here and
        ' is not recalculated.
        If stockno Is Nothing Then Exit Sub
        loadStock(False, False)

        If e.PropertyName = "stockno" Then
            Me.vatno = stock.vatnopurchases
        End If

        ' Trade-in totals must be negative and other totals positive. A wrong sign is flipped, for
        ' example 50 on a trade-in becomes -50, and handling of this event stops there.
        If (e.PropertyName = "line_total_exc") Or (e.PropertyName = "line_total_inc") Then
            If (stock.is_trade_in And Me.line_total_exc > 0) Or (Not stock.is_trade_in And Me.line_total_exc < 0) Then
                Me.line_total_exc = Me.line_total_exc * -1
                Exit Sub
            End If

            If (stock.is_trade_in And Me.line_total_inc > 0) Or (Not stock.is_trade_in And Me.line_total_inc < 0) Then
                Me.line_total_inc = Me.line_total_inc * -1
                Exit Sub
            End If
        End If

        ' Exclusive and inclusive unit prices are kept paired. Each price is converted at 3
        ' decimals and then rounded to 2. Events are suspended during the paired assignment so it
        ' does not trigger the opposite conversion.
        If vatno Is Nothing Then
            vat_amount = 0
        Else
            loadVat(False, False)
            If e.PropertyName = "unit_price_exc" Then
                SuspendPropertyChangeEvent()
                unit_price_inc = Utils.SmartRoundPreferRoundNumber(Vat.InclusiveFromExclusive(unit_price_exc, False, 3), 2)
                ResumePropertyChangeEvent()
            End If

            If e.PropertyName = "unit_price_inc" Then
                SuspendPropertyChangeEvent()
                unit_price_exc = Utils.SmartRoundPreferRoundNumber(Vat.ExclusiveFromInclusive(unit_price_inc, False, 3), 2)
                ResumePropertyChangeEvent()
            End If

            If e.PropertyName = "vatno" Or e.PropertyName = "line_total_exc" Then
                SuspendPropertyChangeEvent()
                unit_price_inc = Utils.SmartRoundPreferRoundNumber(Vat.InclusiveFromExclusive(unit_price_exc, False, 3), 2)
                ResumePropertyChangeEvent()
            End If

        End If

        Dim qty_in_mainunit As Decimal


        ' A positive quantity below the item's minimum order is raised to it, for example 4
        ' becomes 6 when minorder is 6. Zero and negative quantities are left as they are. The
        ' main-unit quantity is then derived from the new quantity.
        If e.PropertyName = "quantity" Then
            loadStock(False, False)
            stock.loadMain_Unit(False, False)
            If quantity > 0 And quantity < stock.minorder Then
                quantity = stock.minorder
            End If

            qty_in_mainunit = Stock_Unit_Price.convertFromQtyTo(Me.Unit, Me.quantity, Me.stock.Main_Unit, 2)

            quantity_mainunit = qty_in_mainunit
        End If

        ' This is the reverse conversion, from main units back to the line's unit. It is skipped
        ' when the main unit's unit_quantity is 0. For whole-quantity items, the result is rounded
        ' before the minimum order is applied.
        If e.PropertyName = "quantity_mainunit" Then
            Dim qty_in_unit As Decimal
            loadStock(False, False)
            stock.loadMain_Unit(False, False)
            If stock.Main_Unit.unit_quantity <> 0 Then

                qty_in_unit = Stock_Unit_Price.convertFromQtyTo(stock.Main_Unit, Me.quantity_mainunit, Me.Unit, 2)

                If stock.sales_wholeqty_only Then
                    qty_in_unit = Utils.RoundBy(qty_in_unit, 1)
                End If

                If qty_in_unit > 0 AndAlso qty_in_unit < stock.minorder Then
                    qty_in_unit = stock.minorder
                End If

                SuspendPropertyChangeEvent()
                quantity = qty_in_unit
                ResumePropertyChangeEvent()
            End If
        End If

        ' Any error from the parent order's recalculation is swallowed, so editing a line is never
        ' interrupted by it.
        Calc()

        If Me.orderno IsNot Nothing Then
            Try
                Order.Calc()
            Catch ex As Exception

            End Try
        End If

    End Sub

    Public Sub setParent(ob As St_Order) Implements IDetailObject(Of St_Order).setParent
        setOrder(ob)
    End Sub

    ''' <summary>
    ''' Sets the exclusive unit price to the list price of the order's supplier for this item, or to
    ''' the stock's supplistprice when no supplier record matches. Through the change handler, this
    ''' also updates the inclusive price and the totals.
    ''' </summary>
    Public Sub ResetPrice()
        If stockno Is Nothing Then Exit Sub
        loadStock(True, False)
        stock.Suppliers.Load(Nothing, True)

        If StockSupplier Is Nothing Then
            Me.unit_price_exc = stock.supplistprice
        Else
            Me.unit_price_exc = StockSupplier.list_price
        End If

    End Sub


#Region "Calculated Roperties"
    ''' <summary>
    ''' The calculated properties return "", 0 or -1 when the line has no stock number. A -1 from
    ''' the stock-quantity properties tells "no item" apart from a real zero.
    ''' </summary>
    Public ReadOnly Property StCode As String
        Get
            If Not stockno.HasValue Then Return ""
            loadStock(False, False)
            Return Me.stock.stcode
        End Get
    End Property


    ''' <summary>
    ''' Returns the first supplier record of the stock item whose supplier matches the parent
    ''' order's supplier, or Nothing. It needs Order to be available.
    ''' </summary>
    Public ReadOnly Property StockSupplier() As Stock_Supplier
        Get

            If stockno Is Nothing Then Return Nothing
            loadStock(False, False)
            Me.stock.Suppliers.Load(Nothing, False)
            For Each ss In Me.stock.Suppliers
                If ss.supplierno = Order.supplierno Then
                    Return ss
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Falls back to the stock master's supplierstno when the order's supplier has no record for
    ''' this item.
    ''' </summary>
    Public ReadOnly Property SupplierCode As String
        Get
            If Not stockno.HasValue Then Return ""
            Dim ss As Stock_Supplier = StockSupplier
            If ss Is Nothing Then Return stock.supplierstno

            Return ss.supplier_stcode
        End Get
    End Property

    Public ReadOnly Property MainUnitName As String
        Get
            If Not stockno.HasValue Then Return ""
            loadStock(False, False)
            If Not stock.main_unitno.HasValue Then Return ""
            stock.loadMain_Unit(False, False)
            Return stock.Main_Unit.unit_name
        End Get
    End Property

    Public ReadOnly Property Barcode As String
        Get
            If Not stockno.HasValue Then Return ""
            loadStock(False, False)
            Return stock.barcode
        End Get
    End Property

    ''' <summary>
    ''' Returns -1 when loading the stock item throws.
    ''' </summary>
    Public ReadOnly Property Weight As Decimal
        Get
            Try
                If Not stockno.HasValue Then
                    Return 0
                End If

                loadStock(False, False)
                Return stock.mass_kg
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The weight is per main unit, so it is multiplied by quantity_mainunit. For example, 2.5 kg
    ''' times 4 gives 10.
    ''' </summary>
    Public ReadOnly Property WeightExt As Decimal
        Get
            If Not stockno.HasValue Then
                Return 0
            End If

            loadStock(False, False)
            Return stock.mass_kg * Me.quantity_mainunit
        End Get
    End Property

    ''' <summary>
    ''' This property has no stock-number guard. The properties below use it only after checking
    ''' both stockno and Order.warehouseno.
    ''' </summary>
    Public ReadOnly Property WarehouseLevel As Stock_Warehouse_Level
        Get
            Return stock.getWarehouseLevel(Order.warehouseno)
        End Get
    End Property

    ''' <summary>
    ''' Uses the warehouse's figure when the order has a receiving warehouse, otherwise the stock
    ''' master's overall figure. The properties that follow use the same pattern.
    ''' </summary>
    Public ReadOnly Property AverageSales As Decimal

        Get
            If Not stockno.HasValue Then Return 0
            loadStock(False, False)


            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.sales_avg
            End If

            Return stock.averagesales
        End Get

    End Property


    Public ReadOnly Property Discontinued As Boolean
        Get
            If Not stockno.HasValue Then Return False
            loadStock(False, False)

            Return stock.is_discontinued
        End Get
    End Property

    Public ReadOnly Property MinLevel As Decimal
        Get
            If Not stockno.HasValue Then Return 0
            loadStock(False, False)

            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.minlevel
            End If

            Return stock.minlevel
        End Get
    End Property

    Public ReadOnly Property MaxLevel As Decimal
        Get
            If Not stockno.HasValue Then Return 0
            loadStock(False, False)

            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.maxlevel
            End If

            Return stock.maxlevel
        End Get
    End Property

    Public ReadOnly Property StockOnHand As Decimal

        Get
            If Not stockno.HasValue Then Return -1
            loadStock(False, False)

            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.quantity_on_hand
            End If

            Return stock.instock
        End Get

    End Property
    Public ReadOnly Property StockAvailable As Decimal

        Get
            If Not stockno.HasValue Then Return -1
            loadStock(False, False)

            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.quantity_available
            End If

            Return stock.stock_available
        End Get
    End Property
    Public ReadOnly Property ReservedStock As Decimal
        Get
            If Not stockno.HasValue Then Return -1
            loadStock(False, False)

            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.quantity_reserved
            End If

            Return stock.stock_reserved

        End Get
    End Property


    Public ReadOnly Property confirmed_demand As Decimal
        Get
            If Not stockno.HasValue Then Return -1
            loadStock(False, False)


            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.quantity_confirmed_demand
            End If

            Return stock.confirmed_demand
        End Get
    End Property

    ''' <summary>
    ''' For example, 20 on hand and 8 confirmed gives 12. Without a stock number, both values are
    ''' -1, so the result is 0.
    ''' </summary>
    Public ReadOnly Property StockUnreserved As Decimal
        Get
            Return Me.StockOnHand - Me.confirmed_demand
        End Get
    End Property

    Public ReadOnly Property OnOrder As Decimal
        Get
            If Not stockno.HasValue Then Return -1
            loadStock(False, False)

            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.quantity_on_order
            End If

            Return stock.onorder
        End Get
    End Property

    Public ReadOnly Property ReOrderLevel As Decimal
        Get
            If Not stockno.HasValue Then Return 0
            loadStock(False, False)

            If Order.warehouseno IsNot Nothing Then
                Return WarehouseLevel.reorderlevel
            End If

            Return stock.reorderlevel
        End Get
    End Property

    ''' <summary>
    ''' Never below 1, so a minorder of 0 gives 1. Unlike its neighbours, this property loads the
    ''' stock item without checking stockno.
    ''' </summary>
    Public ReadOnly Property ReOrderQty As Decimal
        Get
            loadStock(False, False)
            Dim qty As Decimal = Math.Max(stock.minorder, 1)

            Return qty
        End Get
    End Property


    Public ReadOnly Property ReOrderQtyManual As Decimal

        Get
            If Not stockno.HasValue Then Return -1
            loadStock(False, False)

            Return stock.reorderqtymanual

        End Get
    End Property

    ''' <summary>
    ''' Both suggested quantities use the order's DaysToOrderFor. This one uses the regression
    ''' calculation, while SuggestedQtyNoR uses the static one.
    ''' </summary>
    Public ReadOnly Property SuggestedQtyR As Decimal

        Get
            If Not stockno.HasValue Then Return -1
            loadStock(False, False)

            If Order.warehouseno IsNot Nothing Then
                Return SuggestedOrderQuantity.CalcRegression(WarehouseLevel, Order.DaysToOrderFor)
            End If

            Return SuggestedOrderQuantity.CalcRegression(stock, Order.DaysToOrderFor)
        End Get
    End Property

    ''' <summary>
    ''' The name "NotSet" matches no specific branch of the change handler, so it only triggers Calc
    ''' and the order's Calc.
    ''' </summary>
    Public Sub Changed()
        PropertyHasChanged("NotSet")
    End Sub

    Public ReadOnly Property SuggestedQtyNoR As Decimal

        Get
            If Not stockno.HasValue Then Return -1
            loadStock(False, False)
            If Order.warehouseno IsNot Nothing Then
                Return SuggestedOrderQuantity.CalcStatic(WarehouseLevel, Order.DaysToOrderFor)
            End If

            Return SuggestedOrderQuantity.CalcStatic(stock, Order.DaysToOrderFor)

        End Get
    End Property


    ''' <summary>
    ''' For example, 10 ordered, 6 arrived and 1 cancelled leaves 3.
    ''' </summary>
    Public ReadOnly Property QuantityRemaining As Decimal

        Get
            Return quantity - quantity_arrived - quantity_cancelled
        End Get
    End Property

    ''' <summary>
    ''' Zero average sales gives 0 instead of dividing. For example, 30 on hand with an average of
    ''' 10 gives 3.
    ''' </summary>
    Public ReadOnly Property turnover_ratio As Decimal
        Get
            Dim ret As Decimal = 0
            If AverageSales <> 0 Then ret = StockOnHand / AverageSales
            Return ret
        End Get
    End Property


    Public ReadOnly Property CurrentListPrice As Decimal

        Get
            loadStock(False, False)
            loadUnit(False, False)

            If StockSupplier Is Nothing Then
                Return stock.supplistprice
            Else
                Return StockSupplier.list_price
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns 0 for non-stock, service and trade-in items. Otherwise it compares the current list
    ''' price with the line's exclusive unit price.
    ''' </summary>
    Public ReadOnly Property CurrentListPriceDiffPerc As Decimal
        Get
            loadStock(False, False)
            loadUnit(False, False)
            If stock.nsiitem Or stock.serviceitem Or stock.is_trade_in Then Return 0

            Return Utils.PercentageChange(Me.CurrentListPrice, Me.unit_price_exc)
        End Get
    End Property


    Public ReadOnly Property LastPurchaseCost As Decimal
        Get
            loadStock(False, False)
            Return stock.last_purchase_cost
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when the item has no bin assigned.
    ''' </summary>
    Public ReadOnly Property BinLocation As String
        Get
            loadStock(False, False)
            If stock.binno Is Nothing Then Return Nothing
            stock.loadBin(False, False)
            Return stock.Bin.description
        End Get
    End Property

    Public ReadOnly Property LinkedJobsDisplay As String
        Get
            Return Me.LinkedJobs.GetJobListDisplayText()
        End Get
    End Property

    ''' <summary>
    ''' Needs the stock item already loaded; the change handler loads it before calling. For
    ''' example, a price of 10, quantity 3 and 10% discount give discper 0.9, discount_amount 3.00
    ''' and line_total_exc 27.00, or -27.00 for a trade-in. Events are suspended so these
    ''' assignments do not re-enter the change handler.
    ''' </summary>
    Public Sub Calc()

        SuspendPropertyChangeEvent()

        Dim discper As Decimal = (100 - discount_perc) / 100

        If Me.stock.is_trade_in Then
            '' rounding patch for negatives, smartround cant handle negatives currently
            discount_amount = Utils.SmartRound(((discount_perc / 100) * unit_price_exc) * (quantity), 2) * 1
            line_total_exc = Utils.SmartRound((unit_price_exc * quantity) * discper, 2) * -1
        Else
            discount_amount = Utils.SmartRound(((discount_perc / 100) * unit_price_exc) * (quantity), 2)
            line_total_exc = Utils.SmartRound((unit_price_exc * quantity) * discper, 2)
        End If


        If vatno Is Nothing Then
            vat_amount = 0
        Else
            vat_amount = Vat.amountFromExclusive(Me.line_total_exc, False) * -1
        End If

        If vatno Is Nothing Then
            line_total_inc = line_total_exc
        Else
            line_total_inc = Utils.SmartRound(Vat.InclusiveFromExclusive(Me.line_total_exc, False, 3), 2)
        End If

        ResumePropertyChangeEvent()

    End Sub

    ''' <summary>
    ''' Clears previous errors and stops at the first failing rule. The sign check uses the
    ''' inclusive total. Discontinued items are rejected only when the config setting is false, and
    ''' it defaults to true. Whole-quantity items reject fractions, for example 2.5 Mod 1 = 0.5.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()

        loadStock(False, False)

        If stock.is_trade_in And line_total_inc > 0 Then
            _error = "Trade In Item line total must be negative"
            Return False
        End If
        If Not stock.is_trade_in And line_total_inc < 0 Then
            _error = "Non Trade In Item line total must be positive"
            Return False
        End If



        If quantity <= 0 Then
            _error = "Quantity can't be zero or below"
            Return False
        End If

        If Not _ddx.Config.getConfigBool("stock.purchaseorder.allow_discontinued", True) Then
            If stock.is_discontinued Then
                _error = "Item Discontinued"
                Return False
            End If
        End If


        If stock.sales_wholeqty_only AndAlso quantity Mod 1 <> 0 Then
            SetColumnError("quantity", String.Format("{0} can only be whole quantities", stock.stcode))
            Return False
        End If

        Return True
    End Function

#End Region
End Class
End Namespace
