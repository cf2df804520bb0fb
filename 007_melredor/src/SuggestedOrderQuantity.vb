' Computes suggested purchase quantities in two ways: CalcRegression starts from predicted
' next-month sales plus manufacturing, and CalcStatic starts from the reorder level. The public
' overloads accept a master stock record, a per-warehouse level or a purchase-planning row. Each
' copies the needed fields into a TheVars and passes it to the private calculation. AdjustForDays
' scales 30-day figures to the chosen period, and items flagged nsiitem or serviceitem get 0 from
' both methods.
Imports AppCore

Public Class SuggestedOrderQuantity

        ''' <summary>
        ''' Common shape for the three sources. The warehouse constructor takes quantities and
        ''' reorder level from the warehouse row, but minimum order and manual reorder quantity from
        ''' its Stock record.
        ''' </summary>
        Private Class TheVars
            Public NextSales As Decimal
            Public quantity_on_hand As Decimal
            Public quantity_on_order As Decimal
            Public quantity_confirmed_demand As Decimal
            Public minorder As Decimal
            Public reorderqtymanual As Decimal
            Public reorderlevel As Decimal
            Public stockno As Integer
            Public NonPhysicalStock As Boolean

            Public Sub New(stm As Stock.Stmaster)
                stockno = stm.stockno
                NonPhysicalStock = stm.nsiitem Or stm.serviceitem
                NextSales = stm.prediction_next_month_sales + stm.prediction_next_month_manufact
            quantity_on_hand = stm.instock
            quantity_on_order = stm.onorder
            quantity_confirmed_demand = stm.confirmed_demand
            minorder = stm.minorder
            reorderqtymanual = stm.reorderqtymanual
            reorderlevel = stm.reorderlevel
            End Sub

            Public Sub New(stm As Stock.Stock_Warehouse_Level)
                stockno = stm.stockno
                NonPhysicalStock = stm.Stock.nsiitem Or stm.Stock.serviceitem
                NextSales = stm.prediction_next_month_sales + stm.prediction_next_month_manufact
                quantity_on_hand = stm.quantity_on_hand
                quantity_on_order = stm.quantity_on_order
                quantity_confirmed_demand = stm.quantity_confirmed_demand
                minorder = stm.Stock.minorder
                reorderqtymanual = stm.Stock.reorderqtymanual
                reorderlevel = stm.reorderlevel
            End Sub

            Public Sub New(stm As Queries.stock_purchase_planning_ext)
                stockno = stm.stockno
                NonPhysicalStock = stm.nsiitem Or stm.serviceitem
                NextSales = stm.a_prediction_next_month_sales + stm.a_prediction_next_manufact
                quantity_on_hand = stm.a_quantity_on_hand
                quantity_on_order = stm.a_quantity_on_order
                quantity_confirmed_demand = stm.a_confirmed_demand
                minorder = stm.minorderqty
                reorderqtymanual = stm.reorderqtymanual
                reorderlevel = stm.a_reorderlevel
            End Sub
        End Class

    ''' <summary>
    ''' 45 days gives factor 1.5 and 15 days gives 0.5, because / divides as floating point. Zero or
    ''' negative days, or a factor that rounds to 1, return the figure unchanged.
    ''' </summary>
    Public Shared Function AdjustForDays(og As Decimal, daystoorderfor As Integer) As Decimal
        If daystoorderfor = 30 Then Return og
        Dim factor As Decimal = daystoorderfor / 30
        factor = AppCore.Utils.SmartRound(factor, 2)
        If daystoorderfor > 0 And factor <> 1 Then
            Return og * factor
        End If

        Return og
    End Function

    ''' <summary>
    ''' Example: next sales 40 over 30 days, confirmed demand 5, on hand 10 and on order 20 give 15;
    ''' with a minimum order of 24 the result is 24. Totals below 1 give 0.
    ''' </summary>
    Private Shared Function CalcRegression(v As TheVars, daystoorderfor As Integer) As Decimal
        If v.NonPhysicalStock Then Return 0
        Dim f1 As Decimal
        Dim total As Decimal
        f1 = 0
        total = 0
        total += AdjustForDays(v.NextSales, daystoorderfor)
        total += v.quantity_confirmed_demand
        ' Negative on-hand is ignored here rather than added back as CalcStatic does.
        If (v.quantity_on_hand <= 0) Then
        Else
            total -= v.quantity_on_hand
        End If
        total -= v.quantity_on_order
        If (total >= 1) Then
            'reordering
            total = Math.Max(CDec(v.minorder), total)

            total = Utils.SmartRound(total, 0)
        Else
            total = 0
        End If

        Return total
    End Function

    Private Shared Function CalcStatic(v As TheVars, daystoorderfor As Integer) As Decimal
            If v.NonPhysicalStock Then Return 0
            Dim minstock As Decimal
            Dim order As Decimal
            order = 0

            minstock = AdjustForDays(v.reorderlevel, daystoorderfor)

            ' For on-hand of 0 or below, adding its absolute value equals subtracting it. Both
            ' branches therefore give minstock minus on-hand, and a deficit raises the order.
            If (v.quantity_on_hand <= 0) Then
                order = Math.Abs(v.quantity_on_hand) + minstock
            Else
                order = minstock - v.quantity_on_hand
            End If

            ' ... minus any orders on order
            order -= v.quantity_on_order
            ' ... plus any firm demand
            order += v.quantity_confirmed_demand

            ' The manual reorder quantity is added only when an order is already needed. Example:
            ' reorder level 10, on hand 4 and confirmed demand 2 give 8; adding manual 5 gives 13,
            ' and a minimum order of 6 leaves 13.
            If (order > 0) Then order += v.reorderqtymanual
            If (order > 0) Then
                order = Math.Max(Math.Max(CDec(v.minorder), 1), order)
            Else
                'no suggested order and no more reorder values
                order = 0
            End If

            ' Rounds any fraction up, so 12.3 becomes 13.
            order = Math.Ceiling(order)

            Return order
        End Function

    ''' <summary>
    ''' The Stmaster and warehouse overloads default to a 30-day period, which AdjustForDays leaves
    ''' untouched; the planning-row overloads require the period.
    ''' </summary>
    Public Shared Function CalcRegression(stm As Stock.Stmaster, Optional daystoorderfor As Integer = 30) As Decimal
        Return CalcRegression(New TheVars(stm), daystoorderfor)
    End Function

    Public Shared Function CalcRegression(stm As Stock.Stock_Warehouse_Level, Optional daystoorderfor As Integer = 30) As Decimal
        Return CalcRegression(New TheVars(stm), daystoorderfor)
    End Function

    Public Shared Function CalcRegression(stm As Queries.stock_purchase_planning_ext, daystoorderfor As Integer) As Decimal
        Return CalcRegression(New TheVars(stm), daystoorderfor)

    End Function

    Public Shared Function CalcStatic(stm As Stock.Stmaster, Optional daystoorderfor As Integer = 30) As Decimal
            Return CalcStatic(New TheVars(stm), daystoorderfor)
        End Function

    Public Shared Function CalcStatic(stm As Stock.Stock_Warehouse_Level, Optional daystoorderfor As Integer = 30) As Decimal
        Return CalcStatic(New TheVars(stm), daystoorderfor)
    End Function

    Public Shared Function CalcStatic(stm As Queries.stock_purchase_planning_ext, daystoorderfor As Integer) As Decimal
        Return CalcStatic(New TheVars(stm), daystoorderfor)
    End Function


End Class
