' Extends a stock purchase planning row so one set of a_ working fields can stand for item-wide,
' supplier or warehouse figures. GoItemMode, GoSupplierMode or GoWarehouseMode copies the matching
' m_, s_ or wh_ source fields into the a_ fields, stores the ordering days and the unscaled sales
' figures, then runs Calculate to derive totals, shortage and order suggestions. TranslateColumn
' maps the same a_ names to their source columns for a given mode. Save compares DataHash with the
' baseline stored by SaveDBState and, only on a difference, writes through UpdateDatabase for the
' current mode, recalculates and resets the baseline. Call SaveDBState after a mode is chosen,
' otherwise Save has no stored baseline to compare against.
Namespace Queries

''' <summary>
''' Add some usefull methods, used by the webroute handler
''' </summary>
Public Class stock_purchase_planning_ext
    Inherits stock_purchase_planning


    ''' <summary>
    ''' Baseline hash of the editable fields as last saved; Save writes to the database only when
    ''' the current DataHash differs from it.
    ''' </summary>
    Dim _dbstatehash As String

    ''' <summary>
    ''' Set only by the Go*Mode methods; decides which source fields feed the a_ fields and which
    ''' tables UpdateDatabase writes.
    ''' </summary>
    Dim _mode As StockPlanningMode

    Public Property PurchasePrice As Decimal

    ''' <summary>
    ''' Day span handed to the Go*Mode methods; Calculate passes it to SuggestedOrderQuantity to
    ''' scale sales figures and order suggestions.
    ''' </summary>
    Dim OrderingDays As Integer = 0

    ''' <summary>
    ''' Unscaled sales average and next-month prediction captured at mode switch; Calculate restores
    ''' the a_ fields from these before rescaling, so repeated calls do not compound the day
    ''' adjustment.
    ''' </summary>
    Dim og_a_sales_avg As Decimal
    Dim og_a_prediction_next_month_sales As Decimal


    Sub SaveDBState()

        _dbstatehash = DataHash()

    End Sub

    ''' <summary>
    ''' Combines the key fields with the user-editable order quantity, levels and reorderqtymanual;
    ''' a change to any of these changes the hash, while fields outside this list, such as
    ''' PurchasePrice, go undetected by Save.
    ''' </summary>
    Public Function DataHash() As String

        Return AppCore.Utils.cachekeybuild(stockno, supplierno, warehouseno, a_quantity_order, a_minlevel, a_maxlevel, a_reorderlevel, reorderqtymanual)

    End Function

    ''' <summary>
    ''' Writes the editable values to the store that owns them in the current mode; a mode outside
    ''' the three cases writes nothing.
    ''' </summary>
    Sub UpdateDatabase(ByVal ddx As MelreDorContext)

        Select Case _mode

            ' Item mode writes straight onto the stmaster row, with a_quantity_order stored as
            ' order_qty.
            Case StockPlanningMode.Item

                ' no save of supplierno here
                '   save the records aggregated to m_ status fields
                ddx.runSQL("UPDATE stmaster SET order_qty = @order_qty,minlevel=@minlevel,maxlevel=@maxlevel,reorderlevel=@reorderlevel,reorderqtymanual=@reorderqtymanual WHERE stockno = @stockno", New With {stockno, .order_qty = a_quantity_order, .minlevel = a_minlevel, .maxlevel = a_maxlevel, .reorderlevel = a_reorderlevel, reorderqtymanual})

            ' Supplier mode stores the quantity on this supplier's row first, so the item total
            ' below can be rebuilt from all supplier rows; the levels still go to stmaster
            ' directly.
            Case StockPlanningMode.Supplier

                ' save into  the supplier level anyway to prevent changing the suggestion that it gets saved back to supplier quantity
                ' these should be backed by suggestions

                ddx.runSQL("UPDATE STOCK_SUPPLIER SET NEXT_ORDER_QTY = @order_qty WHERE stockno = @stockno and SUPPLIERNO = @supplierno", New With {stockno, .order_qty = a_quantity_order, supplierno})

                ' Must run after the supplier update so the sum includes the new quantity; e.g.
                ' suppliers with 10 and 5 leave stmaster.order_qty at 15.
                ddx.runSQL("UPDATE stmaster SET order_qty = (select sum(NEXT_ORDER_QTY) from STOCK_SUPPLIER WHERE stockno = @stockno),minlevel=@minlevel,maxlevel=@maxlevel,reorderlevel=@reorderlevel,reorderqtymanual=@reorderqtymanual WHERE stockno = @stockno", New With {stockno, .order_qty = a_quantity_order, .minlevel = a_minlevel, .maxlevel = a_maxlevel, .reorderlevel = a_reorderlevel, reorderqtymanual})

            ' Warehouse mode writes this warehouse's row, then rebuilds the stmaster order
            ' quantity and levels as sums over all warehouses of the item; reorderqtymanual has no
            ' warehouse column and goes to stmaster as is.
            Case StockPlanningMode.Warehouse

                ddx.runSQL("UPDATE stock_warehouse_level SET quantity_order = @order_qty,minlevel=@minlevel,maxlevel=@maxlevel,reorderlevel=@reorderlevel WHERE stockno = @stockno AND warehouseno = @warehouseno", New With {stockno, .order_qty = a_quantity_order, warehouseno, .minlevel = a_minlevel, .maxlevel = a_maxlevel, .reorderlevel = a_reorderlevel})

                ' Must follow the warehouse update so the sums include the new values; e.g.
                ' warehouses with minlevel 4 and 6 leave stmaster.minlevel at 10.
                ddx.runSQL("UPDATE stmaster SET order_qty = (select sum(quantity_order) from stock_warehouse_level WHERE stockno = @stockno),minlevel=(select sum(minlevel) from stock_warehouse_level WHERE stockno = @stockno),maxlevel=(select sum(maxlevel) from stock_warehouse_level WHERE stockno = @stockno),reorderlevel=(select sum(reorderlevel) from stock_warehouse_level WHERE stockno = @stockno),reorderqtymanual=@reorderqtymanual WHERE stockno = @stockno", New With {stockno, reorderqtymanual})

        End Select

    End Sub


    ''' <summary>
    ''' Persists only when the hash changed since the last SaveDBState; afterwards it recalculates
    ''' derived values and resets the baseline, so a second Save without edits writes nothing.
    ''' </summary>
    Sub Save(ByVal ddx As MelreDorContext)

        If _dbstatehash <> DataHash() Then


            UpdateDatabase(ddx)

            Calculate()
            SaveDBState()

        End If


    End Sub

    ''' <summary>
    ''' translate the name of a column in purchase planning into a real name, so that the code doesnt have to bother with representing different sources
    ''' </summary>
    Public Shared Function TranslateColumn(ByVal mode As StockPlanningMode, ByVal column As String) As String

        ' Only the thirteen names below are translated; any other name, such as a_confirmed_demand
        ' or a_growth, and any mode outside the three cases, comes back unchanged.
        Dim result As String = column

        Select Case mode

            Case StockPlanningMode.Item


                If column = "a_quantity_on_hand" Then
                    result = "m_quantity_on_hand"
                End If
                If column = "a_quantity_reserved" Then
                    result = "m_quantity_reserved"
                End If
                If column = "a_quantity_available" Then
                    result = "m_quantity_available"
                End If
                If column = "a_quantity_order" Then
                    result = "m_quantity_order"
                End If

                If column = "a_sales_avg" Then
                    result = "m_sales_avg"
                End If

                If column = "a_reorderlevel" Then
                    result = "m_reorderlevel"
                End If
                If column = "a_maxlevel" Then
                    result = "m_maxlevel"
                End If
                If column = "a_minlevel" Then
                    result = "m_minlevel"
                End If

                If column = "a_maxlevel_suggested" Then
                    result = "m_maxlevel_suggested"
                End If

                If column = "a_minlevel_suggested" Then
                    result = "m_minlevel_suggested"
                End If

                If column = "a_order_suggested_static" Then
                    result = "m_order_suggested_static"
                End If

                If column = "a_order_suggested_regression" Then
                    result = "m_order_suggested_regression"
                End If

                If column = "a_quantity_on_order" Then
                    result = "m_quantity_on_order"
                End If

            ' Same as Item mode except the order quantity, which maps to the per-supplier
            ' s_quantity_order rather than the item total.
            Case StockPlanningMode.Supplier

                If column = "a_quantity_on_hand" Then
                    result = "m_quantity_on_hand"
                End If
                If column = "a_quantity_reserved" Then
                    result = "m_quantity_reserved"
                End If
                If column = "a_quantity_available" Then
                    result = "m_quantity_available"
                End If
                If column = "a_quantity_order" Then
                    result = "s_quantity_order"
                End If

                If column = "a_sales_avg" Then
                    result = "m_sales_avg"
                End If

                If column = "a_reorderlevel" Then
                    result = "m_reorderlevel"
                End If
                If column = "a_maxlevel" Then
                    result = "m_maxlevel"
                End If
                If column = "a_minlevel" Then
                    result = "m_minlevel"
                End If

                If column = "a_maxlevel_suggested" Then
                    result = "m_maxlevel_suggested"
                End If

                If column = "a_minlevel_suggested" Then
                    result = "m_minlevel_suggested"
                End If

                If column = "a_order_suggested_static" Then
                    result = "m_order_suggested_static"
                End If

                If column = "a_order_suggested_regression" Then
                    result = "m_order_suggested_regression"
                End If

                If column = "a_quantity_on_order" Then
                    result = "m_quantity_on_order"
                End If

            ' Every listed name maps to its per-warehouse wh_ counterpart.
            Case StockPlanningMode.Warehouse

                If column = "a_quantity_on_hand" Then
                    result = "wh_quantity_on_hand"
                End If
                If column = "a_quantity_reserved" Then
                    result = "wh_quantity_reserved"
                End If
                If column = "a_quantity_available" Then
                    result = "wh_quantity_available"
                End If
                If column = "a_quantity_order" Then
                    result = "wh_quantity_order"
                End If

                If column = "a_sales_avg" Then
                    result = "wh_sales_avg"
                End If

                If column = "a_reorderlevel" Then
                    result = "wh_reorderlevel"
                End If
                If column = "a_maxlevel" Then
                    result = "wh_maxlevel"
                End If
                If column = "a_minlevel" Then
                    result = "wh_minlevel"
                End If

                If column = "a_maxlevel_suggested" Then
                    result = "wh_maxlevel_suggested"
                End If

                If column = "a_minlevel_suggested" Then
                    result = "wh_minlevel_suggested"
                End If

                If column = "a_order_suggested_static" Then
                    result = "wh_order_suggested_static"
                End If

                If column = "a_order_suggested_regression" Then
                    result = "wh_order_suggested_regression"
                End If

                If column = "a_quantity_on_order" Then
                    result = "wh_quantity_on_order"
                End If
        End Select


        Return result
    End Function

    ''' <summary>
    ''' Points the a_ fields at this warehouse's figures, keeping warehousename, then records od and
    ''' the unscaled sales figures before recalculating; Calculate relies on the og_ fields set
    ''' here, so a mode must be chosen before it is called.
    ''' </summary>
    Public Sub GoWarehouseMode(ByVal od As Integer)
        _mode = StockPlanningMode.Warehouse

        a_quantity_on_hand = wh_quantity_on_hand
        a_quantity_reserved = wh_quantity_reserved
        a_quantity_available = wh_quantity_available
        a_quantity_order = wh_quantity_order
        a_sales_avg = wh_sales_avg
        a_reorderlevel = wh_reorderlevel
        a_maxlevel = wh_maxlevel
        a_minlevel = wh_minlevel
        a_maxlevel_suggested = wh_maxlevel_suggested
        a_minlevel_suggested = wh_minlevel_suggested
        a_order_suggested_static = wh_order_suggested_static
        a_order_suggested_regression = wh_order_suggested_regression
        a_quantity_on_order = wh_quantity_on_order

        a_confirmed_demand = wh_confirmed_demand
        a_growth = wh_growth
        a_accuracy = wh_accuracy
        a_prediction_next_month_sales = wh_prediction_next_month_sales
        a_prediction_next_manufact = wh_prediction_next_manufact
        a_manufact_needed_conf_demand = wh_manufact_needed_conf_demand
        OrderingDays = od
        ' Captured after the copy so Calculate can restore the unscaled values each time it runs.
        og_a_sales_avg = a_sales_avg
        og_a_prediction_next_month_sales = a_prediction_next_month_sales

        Calculate()
    End Sub


    ''' <summary>
    ''' Uses item-wide m_ figures except the order quantity, which comes from this supplier's
    ''' s_quantity_order, and labels the row "(global)" since it spans all warehouses.
    ''' </summary>
    Public Sub GoSupplierMode(ByVal od As Integer)
        _mode = StockPlanningMode.Supplier
        a_quantity_on_hand = m_quantity_on_hand
        a_quantity_reserved = m_quantity_reserved
        a_quantity_available = m_quantity_available
        a_quantity_order = s_quantity_order
        a_sales_avg = m_sales_avg
        a_reorderlevel = m_reorderlevel
        a_maxlevel = m_maxlevel
        a_minlevel = m_minlevel
        a_maxlevel_suggested = m_maxlevel_suggested
        a_minlevel_suggested = m_minlevel_suggested
        a_order_suggested_static = m_order_suggested_static
        a_order_suggested_regression = m_order_suggested_regression
        a_quantity_on_order = m_quantity_on_order

        a_confirmed_demand = m_confirmed_demand
        a_growth = m_growth
        a_accuracy = m_accuracy
        a_prediction_next_month_sales = m_prediction_next_month_sales
        a_prediction_next_manufact = m_prediction_next_manufact
        a_manufact_needed_conf_demand = m_manufact_needed_conf_demand

        warehousename = "(global)"
        OrderingDays = od
        og_a_sales_avg = a_sales_avg
        og_a_prediction_next_month_sales = a_prediction_next_month_sales

        Calculate()
    End Sub

    ''' <summary>
    ''' Like supplier mode, but the order quantity comes from the item total m_quantity_order,
    ''' matching what UpdateDatabase writes to stmaster in this mode.
    ''' </summary>
    Public Sub GoItemMode(ByVal od As Integer)

        _mode = StockPlanningMode.Item
        a_quantity_on_hand = m_quantity_on_hand
        a_quantity_reserved = m_quantity_reserved
        a_quantity_available = m_quantity_available
        a_quantity_order = m_quantity_order
        a_sales_avg = m_sales_avg
        a_reorderlevel = m_reorderlevel
        a_maxlevel = m_maxlevel
        a_minlevel = m_minlevel
        a_maxlevel_suggested = m_maxlevel_suggested
        a_minlevel_suggested = m_minlevel_suggested
        a_order_suggested_static = m_order_suggested_static
        a_order_suggested_regression = m_order_suggested_regression
        a_quantity_on_order = m_quantity_on_order

        a_confirmed_demand = m_confirmed_demand
        a_growth = m_growth
        a_accuracy = m_accuracy
        a_prediction_next_month_sales = m_prediction_next_month_sales
        a_prediction_next_manufact = m_prediction_next_manufact
        a_manufact_needed_conf_demand = m_manufact_needed_conf_demand

        warehousename = "(global)"
        OrderingDays = od
        og_a_sales_avg = a_sales_avg
        og_a_prediction_next_month_sales = a_prediction_next_month_sales

        Calculate()

    End Sub

    ''' <summary>
    ''' Derives totals, shortage and suggestions from the a_ fields; it first restores the unscaled
    ''' sales figures so calling it again gives the same result instead of scaling twice.
    ''' </summary>
    Sub Calculate()

        a_sales_avg = og_a_sales_avg
        a_prediction_next_month_sales = og_a_prediction_next_month_sales

        ' Order value at list price, e.g. list_price 2.50 with 40 ordered gives 100.
        total = Decimal.Multiply(list_price, a_quantity_order)

        instock_plus_onorder = Decimal.Add(a_quantity_on_hand, a_quantity_on_order)

        ' Stock left after confirmed demand; negative when demand exceeds stock on hand.
        stock_unreserved = Decimal.Subtract(a_quantity_on_hand, a_confirmed_demand)

        costext = Decimal.Multiply(avecopr, a_quantity_on_hand)

        ' Room up to the max level, first against available stock, then also net of stock on
        ' order; e.g. max 100, available 30 and on order 20 give 70 and 50.
        maxlevel_min_available = Decimal.Subtract(a_maxlevel, a_quantity_available)
        maxlevelminavailableminonorder = Decimal.Subtract(Decimal.Subtract(a_maxlevel, a_quantity_available), a_quantity_on_order)

        ' Stays zero when there is no sales average, avoiding a division by zero; otherwise it is
        ' stock on hand measured in units of average sales.
        turnover_ratio = Decimal.Zero
        If a_sales_avg <> 0 Then
            turnover_ratio = Decimal.Divide(a_quantity_on_hand, a_sales_avg)
        End If


        ' A shortage exists only when confirmed demand exceeds stock on hand, and stock on order
        ' then reduces it; e.g. demand 50, on hand 30, on order 5 gives 15, while on order 25
        ' gives -5, as the result is not clamped after the subtraction.
        Dim st = Decimal.Subtract(a_confirmed_demand, a_quantity_on_hand)
        If st > 0 Then

            st = Decimal.Subtract(st, a_quantity_on_order)
        Else
            st = 0
        End If

        a_stock_shortage = st

        ' Prefers last purchase cost and falls back to list price when that cost is zero; this is
        ' the only place PurchasePrice is set.
        PurchasePrice = If(last_purchase_cost <> 0, last_purchase_cost, list_price)

        ' The suggestions get this row while a_sales_avg and the prediction still hold their
        ' unscaled values; the day adjustment is applied to both only afterwards.
        a_order_suggested_regression = SuggestedOrderQuantity.CalcRegression(Me, OrderingDays)
        a_order_suggested_static = SuggestedOrderQuantity.CalcStatic(Me, OrderingDays)
        a_sales_avg = SuggestedOrderQuantity.AdjustForDays(og_a_sales_avg, OrderingDays)
        a_prediction_next_month_sales = SuggestedOrderQuantity.AdjustForDays(og_a_prediction_next_month_sales, OrderingDays)

    End Sub


    ''' <summary>
    ''' Percentage difference of PurchasePrice from list price, rounded to two decimals and negative
    ''' when buying below list; e.g. list 10 and purchase 8 give -20. A zero list price returns 0
    ''' instead of dividing by zero.
    ''' </summary>
    Public ReadOnly Property ListPriceDiscount As Decimal
        Get

            If list_price = 0 Then
                Return 0

            End If

            Return Math.Round(Decimal.Divide(PurchasePrice - list_price, list_price) * 100.0, 2)

        End Get
    End Property

    ''' <summary>
    ''' The order quantity minus the expected shortfal, so that the user goes back into the screen, but wont cause overstocking.
    ''' </summary>
    Public ReadOnly Property OrderQtyMinShortfall As Decimal

        Get
            ' Order quantity reduced by the expected shortage; e.g. 40 ordered with a shortage of
            ' 15 gives 25.
            Return Decimal.Subtract(a_quantity_order, a_stock_shortage)

        End Get
    End Property

    ''' <summary>
    ''' Shows and edits the order quantity in the buy unit while a_quantity_order stays in the main
    ''' unit; when both units are the same, or unitbuy_qty is 0, the value passes through unchanged.
    ''' </summary>
    Public Property OrderQuantityBuyUnit As Decimal
        Get

            ' if there is no buy unit and no buy_qty => show and enter order quantity in buy unit
            ' if there IS a buy unit, then show only the order quantity in buy unit

            If unitbuy_no = unitmain_no Then
                Return a_quantity_order
            Else

                If unitbuy_qty = 0 Then
                    Return a_quantity_order
                End If


                ' Main-unit quantity divided by the buy-unit size, e.g. 24 with unitbuy_qty 12
                ' gives 2.
                Return AppCore.Utils.RoundBy(a_quantity_order / unitbuy_qty, 1)
            End If

        End Get
        Set(value As Decimal)


            If unitbuy_no = unitmain_no Then
                a_quantity_order = value
            Else
                If unitbuy_qty = 0 Then
                    a_quantity_order = value
                Else

                    ' Converts a buy-unit entry back to main units, e.g. 3 with unitbuy_qty 12
                    ' stores 36.
                    a_quantity_order = value * unitbuy_qty

                End If
            End If


        End Set
    End Property

    ''' <summary>
    ''' Markup of pr10_exc over avecopr through UtilPricing.CalcMarkupFromExcl; the next property
    ''' does the same over PurchasePrice, so it depends on Calculate having run.
    ''' </summary>
    Public ReadOnly Property Pr10MarkupAvgCost() As Decimal
        Get
            Return UtilPricing.CalcMarkupFromExcl(pr10_exc, avecopr)
        End Get
    End Property

    Public ReadOnly Property Pr10MarkupPurchasePrice() As Decimal
        Get
            Return UtilPricing.CalcMarkupFromExcl(pr10_exc, PurchasePrice)
        End Get
    End Property


End Class
End Namespace
