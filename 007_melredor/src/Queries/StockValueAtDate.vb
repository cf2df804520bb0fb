Imports melredor.Stock
Imports melredor.Entities
Imports System.ComponentModel

Namespace Queries

''' <summary>
''' Query over StockValueAtDate rows, opened in read-only fast mode like the other lookup queries
''' here.
''' </summary>
Public Class StockValueAtDate_qry
    Inherits MelreDorQuery(Of StockValueAtDate)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True

    End Sub

End Class

''' <summary>
''' Pre calculated data that you can use to store information about a stocklevel at a particular date in the past
''' </summary>
Public Class StockValueAtDate

    Inherits stock_warehouse_levels

    Public Property each_value As Decimal
    Public Property each_quantity_on_hand As Decimal


    ' current average cost price from stmaster
    Public Property avgcost As Decimal


    ' neew in 2019 to keep a better record and see what our calculated avg cost price was before/ after
    ' original stock plan feedback, where we decided to change avgcost to be per warehouse or not
    Public Property avgcost_stockvalue As Decimal
    Public Property stmaster_avgcost As Decimal

    ''' <summary>
    ''' In case the avgcost remains different after calculation
    ''' </summary>
    Public ReadOnly Property StmasterCalculatedAvgCostDiff As Decimal
        Get
            ' Zero whenever Calculate ran with calc_avgcost False, because both sides are then
            ' taken from avecopr.
            Return avgcost - stmaster_avgcost
        End Get
    End Property

    Public Property IsPhysical As Boolean

    ''' <summary>
    ''' Reads the base columns, then the ones this class adds (stock_warehouse_levels returns
    ''' each_quantity_on_hand, avgcost and avgcost_stockvalue). Missing columns keep their value.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Int32))
        MyBase._FromSQLReader(reader, colidx)
        Dim idx As Int32 = 0
        If colidx.TryGetValue("each_value", idx) AndAlso Not reader.IsDBNull(idx) Then each_value = reader.GetDecimal(idx)
        If colidx.TryGetValue("each_quantity_on_hand", idx) AndAlso Not reader.IsDBNull(idx) Then each_quantity_on_hand = reader.GetDecimal(idx)
        If colidx.TryGetValue("avgcost", idx) AndAlso Not reader.IsDBNull(idx) Then avgcost = reader.GetDecimal(idx)
        If colidx.TryGetValue("avgcost_stockvalue", idx) AndAlso Not reader.IsDBNull(idx) Then avgcost_stockvalue = reader.GetDecimal(idx)
        If colidx.TryGetValue("stmaster_avgcost", idx) AndAlso Not reader.IsDBNull(idx) Then stmaster_avgcost = reader.GetDecimal(idx)
    End Sub

    ''' <summary>
    ''' calc_avgcost False values at current cost, calc_instock False reuses the stored
    ''' quantity_on_hand. When calc_instock is False, d and lpd stay Nothing, so the cost calls
    ''' below receive Nothing.
    ''' </summary>
    Public Sub Calculate(ByVal ddx As MelreDorContext, ByVal ASOF As Date,
                         Optional ByVal calc_avgcost As Boolean = True,
                         Optional ByVal calc_instock As Boolean = True)

        With Me
            Dim stmaster As Stmaster = ddx.Load(Of Stmaster)(.stockno)

            Dim unitprice As Stock_Unit_Price = ddx.Load(Of Stock_Unit_Price)(.unitno)

            Dim d As Date? = Nothing
            Dim lpd As Integer? = Nothing

            ' the unit values for each specific warehouse
            If calc_instock Then
                .each_quantity_on_hand = stmaster.Calculated_InStock_Warehouse(ddx, .warehouseno, ASOF, d, lpd)
            Else
                .each_quantity_on_hand = Me.quantity_on_hand

            End If

            ' Converts eaches back into the stock unit, e.g. 24 eaches with unit_quantity 12 gives
            ' 2. A unit_quantity of 0 throws DivideByZeroException.
            .quantity_on_hand = Decimal.Divide(.each_quantity_on_hand, .unit_quantity)

            If calc_avgcost Then
                .unitvalue = stmaster.CostForValue(unitprice, ASOF)
            Else
                .unitvalue = stmaster.CostForValue(unitprice, d)
            End If
            ' Per-each cost, e.g. a unitvalue of 30.00 for a unit of 12 gives 2.50.
            .each_value = Decimal.Divide(.unitvalue, .unit_quantity)

            ' Rounded to 2 places, e.g. 2.50 x 24 eaches = 60.00.
            .stockvalue = AppCore.Utils.SmartRound(Decimal.Multiply(.each_value, .each_quantity_on_hand), 2)

            ' Taken before avgcost is recalculated below, so StmasterCalculatedAvgCostDiff
            ' compares the stored value against the recalculated one.
            Me.stmaster_avgcost = stmaster.avecopr
            ' figure out the avgcost, probably not best here though
            If calc_avgcost Then
                .avgcost = stmaster.Calculate_AverageCostPrice_Advanced(Nothing, ASOF, lpd)
            Else
                .avgcost = stmaster.avecopr
            End If

            ' Same eaches as stockvalue but priced at avgcost, so the two values can be set side
            ' by side.
            Me.avgcost_stockvalue = AppCore.Utils.SmartRound(Decimal.Multiply(.avgcost, .each_quantity_on_hand), 2)

            Me.IsPhysical = stmaster.IsStockPhysical
        End With


    End Sub

    ''' <summary>
    ''' Same steps as Calculate with both flags True, except the avgcost fields are left untouched.
    ''' </summary>
    Public Sub CalculateValueOnly(ByVal ddx As MelreDorContext, ByVal ASOF As Date)

        With Me
            Dim stmaster As Stmaster = ddx.Load(Of Stmaster)(.stockno)

            Dim unitprice As Stock_Unit_Price = ddx.Load(Of Stock_Unit_Price)(.unitno)

            Dim d As Date? = Nothing
            Dim lpd As Integer? = Nothing

            ' the unit values for each specific warehouse
            .each_quantity_on_hand = stmaster.Calculated_InStock_Warehouse(ddx, .warehouseno, ASOF, d, lpd)


            .quantity_on_hand = Decimal.Divide(.each_quantity_on_hand, .unit_quantity)

            .unitvalue = stmaster.CostForValue(unitprice, ASOF)
            .each_value = Decimal.Divide(.unitvalue, .unit_quantity)

            .stockvalue = AppCore.Utils.SmartRound(Decimal.Multiply(.each_value, .each_quantity_on_hand), 2)


            Me.IsPhysical = stmaster.IsStockPhysical

        End With

    End Sub

    ''' <summary>
    ''' Loads every warehouse level row for the stock number and values each one at asof with
    ''' historical quantity and cost. Returns the same list, now filled in.
    ''' </summary>
    Shared Function ValueAtDateForItem(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal asof As Date) As MelreDorBindingList(Of StockValueAtDate)
        ' create initial list with some data
        Dim qry As New StockValueAtDate_qry(ddx)
        qry.AddWhere("stockno", stockno)
        qry.Run()

        ' base data loaded, now compute the value aspect

        For Each val As StockValueAtDate In qry.List

            val.Calculate(ddx, asof)

        Next

        Return qry.List

    End Function

End Class

Public Class StockValueAtDateCalculator

    Inherits MultiConsumerTaskWithDB(Of StockValueAtDate)


    Public Overrides ReadOnly Property TaskName() As String
        Get
            Return "Stock Value At Date"
        End Get
    End Property


    Private ASOF As Date

    ''' <summary>
    ''' False recalculates both quantity and average cost as of ASOF. True keeps today's average
    ''' cost.
    ''' </summary>
    Public UseCurrentAvgCost As Boolean = False

    Public Sub New(ByVal _asof As Date)
        ASOF = _asof
    End Sub

    Public Overrides Sub ProcessItem(ddx As MelreDorContext, itg As StockValueAtDate)
        itg.SuspendPropertyChangeEvent()
        Try
        If UseCurrentAvgCost Then
            ' sync to todays cost, at current stock avgcost
            ' force the - stock level for the data in stock on hand is feched.

            If ASOF = Today Then
                itg.Calculate(ddx, ASOF, False, False)
            Else
                itg.Calculate(ddx, ASOF, False, True)
            End If
        Else
            ' recalculate both at historical quantity and avg cost

            itg.Calculate(ddx, Me.ASOF, True, True)

        End If
        Finally
        itg.ResumePropertyChangeEvent()
        End Try

    End Sub


End Class


End Namespace
