' Per-warehouse stock level for one stock item, with forecasting helpers. GetLevel finds or
' creates the row for a stock and warehouse, and the manufacturing calculations use it for items
' whose bill of material includes this stock. Calculate_NextSales fits a least-squares line to
' sales history, merged with the packing warehouse's history if any. Its result feeds the
' manufacturing need and the suggested min and max levels. A ThreadSafeMemoryCache can be passed
' through to share history lookups.
Imports melredor.DD.Stock

Namespace Stock
Public Class Stock_Warehouse_Level
    Inherits melredor.DD.Stock.Stock_Warehouse_Level
    Implements IDetailObject(Of Stmaster)

    ''' <summary>
    ''' regressioncoefficient holds R2 as a whole percentage; 50 is used when no fit is made or R2
    ''' is -1.
    ''' </summary>
    Class NextSalesResult
        Public Property nextsales As Decimal
        Public Property regressioncoefficient As Integer
        Public Property slope As Decimal
    End Class

    ''' <summary>
    ''' A missing row is created and saved at once with the stock's main unit; _ddx and stockno are
    ''' set before Stock is read.
    ''' </summary>
    Public Shared Function GetLevel(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal warehouseno As Integer) As Stock_Warehouse_Level
        Dim dblist = New MelreDorQuery(Of Stock_Warehouse_Level)(ddx)
        dblist.AddWhere("stockno", stockno)
        dblist.AddWhere("warehouseno", warehouseno)
        dblist.Run()

        If dblist.List.Count > 0 Then
            Return dblist.List(0)
        End If

        Dim sl = New Stock_Warehouse_Level
        sl._ddx = ddx
        sl.stockno = stockno
        sl.unitno = sl.Stock.main_unitno
        sl.warehouseno = warehouseno
        ddx.Save(sl)
        Return sl
    End Function

    Public Shared Function GetLevels(ByVal ddx As MelreDorContext, ByVal stockno As Integer) As MelreDorBindingList(Of Stock_Warehouse_Level)
        Dim dblist = New MelreDorQuery(Of Stock_Warehouse_Level)(ddx)
        dblist.AddWhere("stockno", stockno)
        dblist.Run()
        Return dblist.List
    End Function

    ''' <summary>
    ''' On hand minus confirmed demand, e.g. 10 on hand and 4 demanded gives 6; Quantity_Unreserved
    ''' computes the same value.
    ''' </summary>
    Public ReadOnly Property Quantity_Uncommited As Decimal
        Get
            Return Me.quantity_on_hand - quantity_confirmed_demand
        End Get
    End Property

    Public ReadOnly Property Quantity_Unreserved As Decimal
        Get
            Return Me.quantity_on_hand - quantity_confirmed_demand
        End Get
    End Property

    Public Sub setParent(ob As [Stmaster]) Implements IDetailObject(Of [Stmaster]).setParent
        Me.setStock(ob)
    End Sub

    ''' <summary>
    ''' Sums the rounded average of this warehouse's history over the group's rmonths and, when the
    ''' warehouse has a packing warehouse, that warehouse's average too.
    ''' </summary>
    Public Function Calculated_AverageSalesQty(ByVal ddx As MelreDorContext, Optional ByVal debug As Boolean = False,
        Optional cache As AppCore.ThreadSafeMemoryCache = Nothing) As Decimal

        Dim group = Me.Stock.Group
        Dim rmonths As Decimal = group.rmonths

        Dim dataset = melredor.Stock.Forecasting.Data.Retrieve(ddx, stockno, CInt(rmonths), warehouseno, False, False, cache)
        Dim average = dataset.AverageRounded()

        If warehouseno IsNot Nothing Then
            _ddx = ddx
            loadWarehouse(False, True)
            If Warehouse.packing_warehouseno IsNot Nothing Then
                dataset = melredor.Stock.Forecasting.Data.Retrieve(ddx, stockno, CInt(rmonths), Warehouse.packing_warehouseno, False, False, cache)
                average += dataset.AverageRounded()
            End If
        End If

        Return average
    End Function

    ''' <summary>
    ''' For each stock whose bill of material uses this item, adds the parent's unmet confirmed
    ''' demand times the summed raw quantity. It then subtracts this level's free stock, floored at
    ''' zero. E.g. parent demand 5, on hand 2 and qty 3 give 9; with 4 on hand and 1 demanded here,
    ''' the result is 9 - 3 = 6. Only nextsales is filled in.
    ''' </summary>
    Public Function Calculate_NeededForManufacturingConfirmedDemand(ByVal ddx As MelreDorContext) As NextSalesResult
        Dim results = ddx.getSQLvalues(<sql>
SELECT ST_BILL_OF_MATERIAL.stockno as bomstockno,sum(St_Bill_Of_Material_Component.QUANTITY_RAW) as qty FROM St_Bill_Of_Material_Component
left join ST_BILL_OF_MATERIAL on (St_Bill_Of_Material_Component.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
WHERE St_Bill_Of_Material_Component.stockno = @stockno
group by ST_BILL_OF_MATERIAL.stockno 
</sql>.Value, New With {.stockno = Me.stockno})

        Dim ret_result = New NextSalesResult

        For Each row In results
            Dim bomstocknoobj As Object = row("bomstockno")
            Dim qty As Decimal = row("qty")

            ' Skips a bill of material that lists its own stock as a component; a zero or negative
            ' quantity counts as 1.
            If bomstocknoobj = stockno Then
                Continue For
            End If

            If qty <= 0 Then
                qty = 1
            End If

            Dim stocklevel = GetLevel(ddx, CInt(bomstocknoobj), warehouseno)
            Dim nextsales = (stocklevel.quantity_confirmed_demand - stocklevel.quantity_on_hand) * qty
            ret_result.nextsales += Math.Max(nextsales, 0)
        Next

        ret_result.nextsales = Math.Max(ret_result.nextsales - Quantity_Unreserved, 0)

        Return ret_result
    End Function

    ''' <summary>
    ''' Works like the confirmed-demand version, but each parent's need is the larger of forecast
    ''' next sales and confirmed demand, less its stock on hand, times qty. This level's own stock
    ''' is not subtracted. A cache is created when none is given.
    ''' </summary>
    Public Function Calculate_NextNeededForManufacturing(ByVal ddx As MelreDorContext, Optional cache As AppCore.ThreadSafeMemoryCache = Nothing) As NextSalesResult
        If cache Is Nothing Then
            cache = New AppCore.ThreadSafeMemoryCache
        End If

        Dim results = ddx.getSQLvalues(<sql>
SELECT ST_BILL_OF_MATERIAL.stockno as bomstockno,sum(St_Bill_Of_Material_Component.QUANTITY_RAW) as qty FROM St_Bill_Of_Material_Component
left join ST_BILL_OF_MATERIAL on (St_Bill_Of_Material_Component.BOMNO = ST_BILL_OF_MATERIAL.BOMNO)
WHERE St_Bill_Of_Material_Component.stockno = @stockno
group by ST_BILL_OF_MATERIAL.stockno 
</sql>.Value, New With {.stockno = Me.stockno})

        Dim ret_result = New NextSalesResult

        For Each row In results
            Dim bomstocknoobj As Object = row("bomstockno")
            Dim qty As Decimal = row("qty")

            If bomstocknoobj = stockno Then
                Continue For
            End If

            If qty <= 0 Then
                qty = 1
            End If

            ' Results are cached per parent stock and warehouse. E.g. forecast 10, on hand 4,
            ' demand 6 and qty 2 give max(12, 4) = 12.
            Dim cachekey = AppCore.Utils.cachekeybuild("Calculate_NextNeededForManufacturing-WH", bomstocknoobj, warehouseno)
            Dim cacheresult As Decimal
            If Not cache.CacheTryGet(cachekey, cacheresult) Then
                Dim stocklevel = GetLevel(ddx, CInt(bomstocknoobj), warehouseno)
                Dim nextsaleresult = stocklevel.Calculate_NextSales(ddx, cache)
                cacheresult = Math.Max((nextsaleresult.nextsales - stocklevel.quantity_on_hand) * qty, (stocklevel.quantity_confirmed_demand - stocklevel.quantity_on_hand) * qty)

                cache.CacheSet(cachekey, cacheresult)
            End If

            ret_result.nextsales += Math.Max(cacheresult, 0)
        Next


        Return ret_result
    End Function

    ''' <summary>
    ''' With two or more history points, Extend appends one forecast period whose Forecast becomes
    ''' nextsales, with slope M and R2 as a percentage. With fewer points it falls back to sales_avg
    ''' and slope 0.
    ''' </summary>
    Public Function Calculate_NextSales(ByVal ddx As MelreDorContext, Optional ByVal cache As AppCore.ThreadSafeMemoryCache = Nothing) As NextSalesResult
        Try
            Stock.loadGroup(False, True)
            Dim rmonths As Integer = CInt(Stock.Group.rmonths)

            Dim dataset = melredor.Stock.Forecasting.Data.Retrieve(ddx, stockno, rmonths, warehouseno, False, False, cache)

            loadWarehouse(False, True)
            If Warehouse.packing_warehouseno IsNot Nothing Then
                Dim dataset2 = melredor.Stock.Forecasting.Data.Retrieve(ddx, stockno, rmonths, Warehouse.packing_warehouseno, False, False, cache)
                dataset.AddMerge(dataset2)
            End If

            Dim ret_result = New NextSalesResult

            If dataset.Count >= 2 Then
                Dim lsq = New melredor.Stock.Forecasting.LeastSquares(dataset)
                lsq.Extend(dataset, 1)

                ret_result.nextsales = dataset(dataset.Count - 1).Forecast
                ret_result.slope = lsq.M
                If lsq.R2 = -1 Then
                    ret_result.regressioncoefficient = 50
                Else
                    ret_result.regressioncoefficient = CInt(lsq.R2 * 100)
                End If
            Else
                ret_result.regressioncoefficient = 50
                ret_result.slope = 0
                ret_result.nextsales = Me.sales_avg
            End If

            'Limit slope to 2 decimal places
            ret_result.slope = Math.Round(ret_result.slope, 2)

            Return ret_result
        Catch fbex As FirebirdSql.Data.FirebirdClient.FbException
            If fbex.Message.Contains("Integer overflow") Then
                Dim r = New NextSalesResult
                r.nextsales = 2147483647
                r.slope = 1
                r.regressioncoefficient = 0
                Return r
            Else
                Throw
            End If
        Catch ex As System.OverflowException
            Dim r = New NextSalesResult
            r.nextsales = 2147483647
            r.slope = 1
            r.regressioncoefficient = 0
            Return r
        End Try
    End Function

    ''' <summary>
    ''' NextSales / 30.5 is a per-day rate, multiplied by the supplier lead time but never by fewer
    ''' than 30.5 days; with no supplier the lead time is 7 days. E.g. 61 with a 10-day lead gives 2
    ''' × 30.5 = 61, and a 45-day lead gives 90. The result is clamped to 0..10000 and rounded down.
    ''' </summary>
    Public Function Calculate_SuggestedMaxLevel(ByVal ddx As MelreDorContext, ByVal NextSales As Decimal) As Decimal
        Dim lt_days As Decimal
        Dim ns_month As Double

        ns_month = System.Convert.ToDouble(NextSales) / 30.5

        Dim ltd As Integer = 7

        If Me.Stock.supplierno IsNot Nothing Then
            Me.Stock.loadSupplier(False, False)

            ltd = Math.Max(1, Me.Stock.Supplier.lead_time_days)
        End If

        lt_days = Math.Max(ltd, 30.5)
        Dim ret As Decimal = ns_month * lt_days

        ret = AppCore.Utils.SmartRound(ret, 2)
        ret = Math.Max(ret, 0)
        ret = Math.Min(10000, ret)
        ret = Math.Floor(ret)

        Return ret
    End Function

    ''' <summary>
    ''' The per-day rate times lead days, raised by the group's safety percent, clamped to 0..10000
    ''' and rounded up. E.g. NextSales 61, lead 10 and safety 20 give 2 × 10 × 1.2 = 24. safety /
    ''' 100 is floating division, so 20 gives 0.2.
    ''' </summary>
    Public Function Calculate_SuggestedMinLevel(ByVal ddx As MelreDorContext, ByVal NextSales As Decimal) As Decimal
        Me.Stock.loadGroup(False, False)

        Dim ret As Decimal
        Dim safety As Integer = CInt(Me.Stock.Group.safety)

        Dim lt_days As Decimal
        Dim ns_month As Decimal

        Dim ltd As Integer = 7

        If Me.Stock.supplierno IsNot Nothing Then
            Me.Stock.loadSupplier(False, False)

            ltd = Math.Max(1, Me.Stock.Supplier.lead_time_days)
        End If

        ns_month = System.Convert.ToDouble(NextSales) / 30.5
        lt_days = ns_month * ltd
        lt_days *= (1 + (safety / 100))

        ret = AppCore.Utils.SmartRound(lt_days, 2)
        ret = Math.Max(ret, 0)
        ret = Math.Min(10000, ret)
        ret = Math.Ceiling(ret)

        Return ret
    End Function

    ''' <summary>
    ''' Both suggestions are delegated to SuggestedOrderQuantity with 30 as the second argument.
    ''' </summary>
    Public Function SuggestedQtyStatic() As Decimal
        Return SuggestedOrderQuantity.CalcStatic(Me, 30)
    End Function

    Public Function Calculate_SuggestedOrderQty(ByVal ddx As MelreDorContext) As Decimal
        Return SuggestedOrderQuantity.CalcRegression(Me, 30)
    End Function

    ''' <summary>
    ''' Items flagged nsiitem or serviceitem give 0, as does no confirmed demand. Otherwise the
    ''' result is demand minus on hand minus on order, using this level's on-order when positive and
    ''' the stock's onorder otherwise. E.g. 10 demanded, 3 on hand, none on order here and 5 on the
    ''' stock give 2. The result can be negative.
    ''' </summary>
    Public Function Calculated_Shortage() As Decimal
        If Me.Stock.nsiitem Or Me.Stock.serviceitem Then
            Return 0
        End If

        Dim ret_shortage As Decimal = 0

        If Me.quantity_confirmed_demand > 0 Then
            ret_shortage = Me.quantity_confirmed_demand - Me.quantity_on_hand

            If Me.quantity_on_order > 0 Then
                ret_shortage = ret_shortage - Me.quantity_on_order
            Else
                ret_shortage = ret_shortage - Me.Stock.onorder
            End If
        End If

        Return ret_shortage
    End Function

End Class
End Namespace
