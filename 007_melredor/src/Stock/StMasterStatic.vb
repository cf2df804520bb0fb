Namespace Stock
''' <summary>
''' Stock figures for one item worked out from the movement and document tables, without loading
''' the item. Quantities are in base units: each row's quantity times its unit's unit_quantity.
''' </summary>
Public NotInheritable Class StMasterStatic

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Sum of stdetail quantities, optionally for one warehouse, up to a posting date, an edit
    ''' time and an audit number. Rounded to 4 places.
    ''' </summary>
    Public Shared Function Calculate_StockOnHand(ddx As MelreDorContext, stockno As Integer, Optional warehouseno As Integer? = Nothing, Optional asof As DateTime? = Nothing, Optional asof_edit As DateTime? = Nothing, Optional end_auditno As Integer? = Nothing) As Decimal
        Dim s As String = "SELECT coalesce(sum(cast(stdetail.qty as double precision) * cast(stock_unit_price.unit_quantity as double precision)),0) FROM stdetail INNER JOIN stock_unit_price ON stdetail.unitno = stock_unit_price.priceno WHERE stdetail.stockno = @stockno"
        If warehouseno.HasValue Then s &= " AND stdetail.warehouseno = @warehouseno"
        If asof.HasValue Then s &= " AND stdetail.stdate <= @asof"
        If asof_edit.HasValue Then s &= " AND stdetail.editdate <= @asof_edit"
        If end_auditno.HasValue Then s &= " AND stdetail.auditno <= @end_auditno"
        Dim d As Decimal? = ddx.getSQLvalueDecimal(s, New With {stockno, warehouseno, .asof = If(asof.HasValue, CType(asof.Value.Date, Date?), Nothing), asof_edit, end_auditno})
        Return Math.Round(d.GetValueOrDefault(0), 4)
    End Function

    Public Shared Function InStockNonCached(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?) As Decimal
        If Not stockno.HasValue Then Return 0
        Return Calculate_StockOnHand(ddx, stockno.Value, warehouseno)
    End Function

    ''' <summary>
    ''' Stock allocated on open sales orders. A line's warehouse is its own sending warehouse, or
    ''' else its order's.
    ''' </summary>
    Public Shared Function CalculateStockReservedSalesOrder(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?) As Decimal
        Dim s As String = "
SELECT coalesce(sum(cast(QU_SALES_ORDER_DETAIL.QUANTITY_ALLOCATED as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0)
FROM QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE QU_SALES_ORDER.IS_CANCELLED = 0 AND QU_SALES_ORDER.IS_COMPLETE = 0 AND QU_SALES_ORDER_DETAIL.STOCKNO = @stockno"
        If warehouseno.HasValue Then s &= " AND coalesce(QU_SALES_ORDER_DETAIL.SENDING_WAREHOUSENO, QU_SALES_ORDER.SENDING_WAREHOUSENO) = @warehouseno"
        Return SumOrZero(ddx, s, stockno, warehouseno)
    End Function

    ''' <summary>
    ''' Stock allocated on open job cards. A line's warehouse is its own sending warehouse, or else
    ''' its job card's.
    ''' </summary>
    Public Shared Function CalculateStockReservedJobcard(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?) As Decimal
        Dim s As String = "
SELECT coalesce(sum(cast(JOBDETAILS.QUANTITY_ALLOCATED as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0)
FROM JOBCARD
  INNER JOIN JOBDETAILS ON JOBDETAILS.JOBNO = JOBCARD.JOBNO
  INNER JOIN STOCK_UNIT_PRICE ON JOBDETAILS.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE JOBCARD.CANCELLED = 0 AND JOBCARD.COMPLETED = 0 AND JOBDETAILS.STOCKNO = @stockno"
        If warehouseno.HasValue Then s &= " AND coalesce(JOBDETAILS.SENDING_WAREHOUSENO, JOBCARD.SENDING_WAREHOUSENO) = @warehouseno"
        Return SumOrZero(ddx, s, stockno, warehouseno)
    End Function

    ''' <summary>
    ''' Stock allocated to components of production runs not yet complete, leaving out one
    ''' component line when exclude_componentno is given.
    ''' </summary>
    Public Shared Function CalculateStockReservedProductionRun(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?, Optional exclude_componentno As Integer? = Nothing) As Decimal
        Dim s As String = "
SELECT coalesce(sum(cast(ST_BOM_PRODUCTION_RUN_COMPONENT.QUANTITY_ALLOCATED as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0)
FROM ST_BOM_PRODUCTION_RUN_COMPONENT
  INNER JOIN ST_BOM_PRODUCTION_RUN ON ST_BOM_PRODUCTION_RUN_COMPONENT.PRODRUNNO = ST_BOM_PRODUCTION_RUN.PRODRUNNO
  INNER JOIN STOCK_UNIT_PRICE ON ST_BOM_PRODUCTION_RUN_COMPONENT.UNITNO = STOCK_UNIT_PRICE.PRICENO
WHERE ST_BOM_PRODUCTION_RUN.IS_COMPLETE = 0 AND ST_BOM_PRODUCTION_RUN_COMPONENT.STOCKNO = @stockno"
        If warehouseno.HasValue Then s &= " AND ST_BOM_PRODUCTION_RUN_COMPONENT.WAREHOUSENO = @warehouseno"
        If exclude_componentno.HasValue Then s &= " AND ST_BOM_PRODUCTION_RUN_COMPONENT.PRODRUNCOMPONENTNO <> @exclude_componentno"
        If Not stockno.HasValue Then Return 0
        Dim d As Decimal? = ddx.getSQLvalueDecimal(s, New With {.stockno = stockno.Value, warehouseno, exclude_componentno})
        Return Math.Round(d.GetValueOrDefault(0), 4)
    End Function

    ''' <summary>
    ''' Quantities on transfer orders not yet sent, held in their sending warehouse.
    ''' </summary>
    Public Shared Function CalculateStockReservedWarehouseTransfer(ddx As MelreDorContext, stockno As Integer?, Optional warehouseno As Integer? = Nothing) As Decimal
        Dim s As String = "
SELECT coalesce(sum(cast(STOCK_WH_TRANSFER_ORDER_DETAIL.QUANTITY_SENT as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0)
FROM STOCK_WH_TRANSFER_ORDER_DETAIL
  INNER JOIN STOCK_WH_TRANSFER_ORDER ON STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERNO = STOCK_WH_TRANSFER_ORDER.ORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_WH_TRANSFER_ORDER_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO
WHERE STOCK_WH_TRANSFER_ORDER.IS_SENT = 0 AND STOCK_WH_TRANSFER_ORDER_DETAIL.STOCKNO = @stockno"
        If warehouseno.HasValue Then s &= " AND STOCK_WH_TRANSFER_ORDER.SENDING_WAREHOUSENO = @warehouseno"
        Return SumOrZero(ddx, s, stockno, warehouseno)
    End Function

    ''' <summary>
    ''' Quantity packed on open sales orders that are sent from this warehouse.
    ''' </summary>
    Public Shared Function CalculatedQuantityPackedSendingWarehouse(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?) As Decimal
        Dim s As String = "
SELECT coalesce(sum(cast(QU_SALES_ORDER_DETAIL.QUANTITY_PACKED as double precision) * STOCK_UNIT_PRICE.UNIT_QUANTITY),0)
FROM QU_SALES_ORDER_DETAIL
  INNER JOIN QU_SALES_ORDER ON QU_SALES_ORDER_DETAIL.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO
  INNER JOIN STOCK_UNIT_PRICE ON QU_SALES_ORDER_DETAIL.STOCK_UNIT = STOCK_UNIT_PRICE.PRICENO
WHERE QU_SALES_ORDER.IS_CANCELLED = 0 AND QU_SALES_ORDER.IS_COMPLETE = 0 AND QU_SALES_ORDER_DETAIL.STOCKNO = @stockno
  AND coalesce(QU_SALES_ORDER_DETAIL.SENDING_WAREHOUSENO, QU_SALES_ORDER.SENDING_WAREHOUSENO) = @warehouseno"
        If Not warehouseno.HasValue Then Return 0
        Return SumOrZero(ddx, s, stockno, warehouseno)
    End Function

    Private Shared Function SumOrZero(ddx As MelreDorContext, sql As String, stockno As Integer?, warehouseno As Integer?) As Decimal
        If Not stockno.HasValue Then Return 0
        Dim d As Decimal? = ddx.getSQLvalueDecimal(sql, New With {.stockno = stockno.Value, warehouseno})
        Return Math.Round(d.GetValueOrDefault(0), 4)
    End Function

    ''' <summary>
    ''' Recalculates and saves the item's global and warehouse levels in a save of its own, and its
    ''' average cost when asked.
    ''' </summary>
    Public Shared Sub CalcStockLevels(ddx As MelreDorContext, stockno As Integer?, Optional UpdateAverageCost As Boolean = False)
        If Not stockno.HasValue Then Return
        Try
            ddx.BeginSave()
            Dim item = ddx.Load(Of Stmaster)(stockno.Value)
            item.UpdateStockLevels(ddx)
            If UpdateAverageCost Then item.avecopr = item.Calculate_AverageCostPrice(ddx)
            ddx.Save(item)
            ddx.EndSave()
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Stored on-hand of the warehouse level row (or the item's own total when no warehouse is
    ''' given), kept in the context cache.
    ''' </summary>
    Public Shared Function InStockCached(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?) As Decimal
        Return StoredLevel(ddx, stockno, warehouseno, "quantity_on_hand", "instock")
    End Function

    Public Shared Function ReservedCached(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?) As Decimal
        Return StoredLevel(ddx, stockno, warehouseno, "quantity_reserved", "stock_reserved")
    End Function

    Public Shared Function AvailableCached(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?) As Decimal
        Return StoredLevel(ddx, stockno, warehouseno, "quantity_available", "stock_available")
    End Function

    Private Shared Function StoredLevel(ddx As MelreDorContext, stockno As Integer?, warehouseno As Integer?, levelcol As String, mastercol As String) As Decimal
        If Not stockno.HasValue Then Return 0
        Dim sql As String
        If warehouseno.HasValue Then
            sql = String.Format("SELECT first 1 {0} FROM stock_warehouse_level WHERE stockno = @stockno AND warehouseno = @warehouseno", levelcol)
        Else
            sql = String.Format("SELECT {0} FROM stmaster WHERE stockno = @stockno", mastercol)
        End If
        Return CDec(ddx.Cacher(Function()
                                   Return ddx.getSQLvalueDecimal(sql, New With {.stockno = stockno.Value, warehouseno}).GetValueOrDefault(0)
                               End Function, "StMasterStatic", levelcol, CStr(stockno.Value), CStr(warehouseno)))
    End Function

    ''' <summary>
    ''' Value of qty base units on hand, taken from the newest incoming movements first (credit
    ''' note returns are not purchases). Each row is costed at its cost per base unit. Rounded to
    ''' 2 places.
    ''' </summary>
    Public Shared Function FIFO(ddx As MelreDorContext, stockno As Integer, qty As Decimal, asof As DateTime?) As Decimal
        Dim s As String = "SELECT cast(stdetail.qty as double precision) * stock_unit_price.unit_quantity as qty_ext, stdetail.costprice / stock_unit_price.unit_quantity as unitcost FROM stdetail INNER JOIN stock_unit_price ON stdetail.unitno = stock_unit_price.priceno WHERE stdetail.stockno = @stockno AND stdetail.qty > 0 AND stdetail.module <> 'CRN' AND stock_unit_price.unit_quantity <> 0"
        If asof.HasValue Then s &= " AND stdetail.stdate <= @asof"
        s &= " ORDER BY stdetail.stdate DESC, stdetail.auditno DESC, stdetail.detailno DESC"
        Dim remaining As Decimal = qty
        Dim value As Decimal = 0
        If remaining <= 0 Then Return 0
        For Each row In ddx.getSQLvalues(s, New With {stockno, .asof = If(asof.HasValue, CType(asof.Value.Date, Date?), Nothing)})
            Dim take As Decimal = Math.Min(remaining, CDec(row("qty_ext")))
            value += take * CDec(row("unitcost"))
            remaining -= take
            If remaining <= 0 Then Exit For
        Next
        Return Math.Round(value, 2)
    End Function

    ''' <summary>
    ''' Average monthly sales over the last months, from the forecasting data set.
    ''' </summary>
    Public Shared Function Calculated_AverageSalesQty(ddx As MelreDorContext, stockno As Integer, months As Decimal, Optional debug As Boolean = False) As Decimal
        Dim dataset = Forecasting.Data.Retrieve(ddx, stockno, CInt(months))
        If debug Then
            For Each p In dataset
                Console.WriteLine("{0}: {1}", p.x, p.y)
            Next
        End If
        Return dataset.AverageRounded()
    End Function

    ''' <summary>
    ''' Cost per base unit of the newest goods received row; 0 when none.
    ''' </summary>
    Public Shared Function Calculated_LastPurchaseCost(ddx As MelreDorContext, stockno As Integer?) As Decimal
        If Not stockno.HasValue Then Return 0
        Dim d As Decimal? = ddx.getSQLvalueDecimal("SELECT first 1 stdetail.costprice / stock_unit_price.unit_quantity FROM stdetail INNER JOIN stock_unit_price ON stdetail.unitno = stock_unit_price.priceno WHERE stdetail.stockno = @stockno AND stdetail.module = 'GRV' AND stdetail.qty > 0 AND stock_unit_price.unit_quantity <> 0 ORDER BY stdetail.stdate DESC, stdetail.auditno DESC, stdetail.detailno DESC", New With {.stockno = stockno.Value})
        Return Math.Round(d.GetValueOrDefault(0), 4)
    End Function

    Public Shared Function Calculated_LastPurchaseDate(ddx As MelreDorContext, stockno As Integer?) As DateTime?
        If Not stockno.HasValue Then Return Nothing
        Return ddx.getSQLvalueDate("SELECT max(stdate) FROM stdetail WHERE stockno = @stockno AND module = 'GRV' AND qty > 0", New With {.stockno = stockno.Value})
    End Function

    Public Shared Function Calculated_LastSoldDate(ddx As MelreDorContext, stockno As Integer?) As DateTime?
        If Not stockno.HasValue Then Return Nothing
        Return ddx.getSQLvalueDate("SELECT max(stdate) FROM stdetail WHERE stockno = @stockno AND module = 'INV' AND qty < 0", New With {.stockno = stockno.Value})
    End Function

    ''' <summary>
    ''' Items with at least one movement in the warehouse.
    ''' </summary>
    Public Shared Function ItemsWithStdetailWarehouse(ddx As MelreDorContext, warehouseno As Integer) As List(Of Integer)
        Return ddx.getSQLScalarValuesInteger("SELECT DISTINCT stockno FROM stdetail WHERE warehouseno = @warehouseno AND stockno IS NOT NULL ORDER BY stockno", New With {warehouseno})
    End Function

    ''' <summary>
    ''' Columns that belong to one item only and are not copied to a variant.
    ''' </summary>
    Private Shared ReadOnly NotTransferred As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "stockno", "stcode", "barcode", "description1", "supplierstno", "refno", "avecopr", "averagesales", "datebought", "datesold",
        "editdate", "exported", "haspic", "instock", "lastbeforepr", "lastpr", "main_unitno", "buying_unitno", "onorder",
        "purchase_cost_latest", "serverno", "useredit", "stock_reserved", "stock_available", "order_qty", "suggested_static_order_qty",
        "last_purchase_cost", "webshop_product_id", "webshop_updated", "webshop_itemname", "product_url", "date_added", "stock_shortage",
        "onorder_reserved", "confirmed_demand", "suggested_maxlevel", "suggested_minlevel", "prediction_next_month_sales",
        "prediction_next_month_manufact", "manufact_needed_conf_demand", "supplier_stock_onhand", "supplier_has_stock",
        "combinationitem", "labels_to_print", "regressioncoefficient", "slope", "sugreorderqty", "delete_"}

    ''' <summary>
    ''' Makes newitem a variant of master: the master's settings are copied (not its codes, stock
    ''' figures or history), newitem is saved, and its main unit takes the master main unit's name,
    ''' quantity and prices.
    ''' </summary>
    Public Shared Sub TransferBasedOn(ddx As MelreDorContext, newitem As Stmaster, master As Stmaster)
        Dim d = master._ToDictionary
        Dim keep = newitem._ToDictionary
        For Each k In d.Keys.ToList
            If NotTransferred.Contains(k) Then d(k) = keep(k)
        Next
        newitem.__LoadingMode = True
        newitem._FromDictionary(d)
        newitem.__LoadingMode = False
        ddx.Save(newitem)

        master.loadMain_Unit(False, False)
        If master.Main_Unit Is Nothing Then Return
        newitem.loadMain_Unit(True, False)
        Dim nu As Stock_Unit_Price = newitem.Main_Unit
        Dim ud = master.Main_Unit._ToDictionary
        Dim nud = nu._ToDictionary
        ud("priceno") = nud("priceno")
        ud("stockno") = nud("stockno")
        nu.__LoadingMode = True
        nu._FromDictionary(ud)
        nu.__LoadingMode = False
        ddx.Save(nu)
    End Sub

    ''' <summary>
    ''' One item's figures for inventory analysis.
    ''' </summary>
    Public Class InventoryStatistics
        Public stockno As Integer
        Public warehouseno As Integer?
        Public OnHand As Decimal
        Public AverageCost As Decimal
        Public Value As Decimal
        Public AverageMonthlySales As Decimal
        Public LastPurchaseDate As DateTime?
        Public LastSoldDate As DateTime?
    End Class

    ''' <summary>
    ''' On hand, average cost and value at a date (Nothing: now), with the item's average monthly
    ''' sales and last purchase and sale dates.
    ''' </summary>
    Public Shared Function CalculateInventoryStatistics(ddx As MelreDorContext, stockno As Integer, warehouseno As Integer?, asof As DateTime?) As InventoryStatistics
        Dim item = ddx.Load(Of Stmaster)(stockno)
        Dim r As New InventoryStatistics With {.stockno = stockno, .warehouseno = warehouseno}
        r.OnHand = item.Calculated_InStock_Warehouse(ddx, warehouseno, asof)
        If asof.HasValue Then
            r.AverageCost = item.Calculate_AverageCostPriceAtDate(ddx, asof.Value)
        Else
            r.AverageCost = item.Calculate_AverageCostPrice(ddx)
        End If
        r.Value = Math.Round(r.OnHand * r.AverageCost, 2)
        item.loadGroup()
        If item.Group IsNot Nothing Then r.AverageMonthlySales = Calculated_AverageSalesQty(ddx, stockno, item.Group.rmonths)
        r.LastPurchaseDate = Calculated_LastPurchaseDate(ddx, stockno)
        r.LastSoldDate = Calculated_LastSoldDate(ddx, stockno)
        Return r
    End Function

End Class
End Namespace
