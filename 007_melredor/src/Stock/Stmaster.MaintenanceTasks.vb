' Holds two stock maintenance tasks. StMasterRecalcMaintenance queues stock numbers, either a
' supplied list or every row of stmaster, into its multi-consumer base. For each item it refreshes
' the has-picture flag, then recalculates warehouse, lot, suggested and detail-derived figures
' before saving and updating global and supplier data. StMasterMaintenance runs one fixed sequence
' of SQL statements that fill nulls with defaults, clamp out-of-range numbers, give rows without a
' warehouse the default warehouse and repoint unit references that belong to a different item.
Imports melredor.DD

Namespace Stock

Public Class StMasterRecalcMaintenance
    Inherits MultiConsumerTaskWithDB(Of Integer)

    Private _stocklist As List(Of Integer) = Nothing


    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Stock Recalc"
        End Get
    End Property
    Sub New()
    End Sub
    Sub New(stocklist As List(Of Integer))
        _stocklist = stocklist
    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        ' The flag defaults to True when unset. This run switches it off only if it was on, and
        ' the Cancelled handler below turns it back on under the same condition.
        Dim stocklevelRecalcConfig As Boolean = ddx.Config.getConfigBool("flag.stocklevelrecalc", True)
        If stocklevelRecalcConfig = True Then
            ' to prevent recalc of stock level in some triggers
            ddx.Config.setConfig("flag.stocklevelrecalc", False)
        End If

        ' With no list from the constructor, every stockno in stmaster is loaded here and kept in
        ' the field.
        If _stocklist Is Nothing Then
            _stocklist = ddx.getSQLScalarValuesInteger("select stockno from stmaster")
        End If
        MyBase.AddRange(_stocklist, True)
        AddHandler Cancelled, Sub()
                                  If stocklevelRecalcConfig = True Then
                                      ddx.Config.setConfig("flag.stocklevelrecalc", True)
                                  End If
                              End Sub
        MyBase.Run(ddx)
    End Sub

    Public Overrides Sub ProcessItem(ddx As MelreDorContext, stockno As Integer)
        Dim noOfPhotos As Integer?

        Dim stmaster As Stmaster = ddx.Load(Of Stmaster)(stockno)
        '
        ' ***** Handle has picture *****
        '
        noOfPhotos = ddx.getSQLvalue(<sql>SELECT Count(*) 
                                                  FROM STOCK_IMAGE 
                                                    left JOIN C_DOCUMENT_IMAGE ON STOCK_IMAGE.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO
                                                  WHERE
                                                    STOCK_IMAGE.STOCKNO = @stockno AND
                                                    C_DOCUMENT_IMAGE.TAG IS NULL </sql>.Value, New With {.stockno = stmaster.stockno})
        ' A missing count is treated as zero, which leaves haspic False.
        If noOfPhotos Is Nothing Then
            noOfPhotos = 0
        End If
        stmaster.haspic = (noOfPhotos > 0)

        Try
            stmaster.Maintenance()

            ' If the item has any repeated warehouse/unit combination, all of its warehouse level
            ' rows are deleted, not just the repeats, before the levels are recalculated on the
            ' next line. Items without repeats are untouched.
            ddx.runSQL("DELETE from STOCK_WAREHOUSE_LEVEL where stockno in (select stockno from STOCK_WAREHOUSE_LEVEL group by stockno,WAREHOUSENO,UNITNO having count(*) > 1) and stockno =@stockno", New With {.stockno = stmaster.stockno})

            stmaster.UpdateStockLevels(ddx, False)
            Stock_Lot_Warehouse_Level.UpdateLotWarehouseLevels(ddx, stmaster)


            stmaster.UpdateSuggested(ddx)

            stmaster.Maintenance_RecalcFromStDetail(ddx)

            ' Global level is updated by stock number only after the item has been saved.
            ddx.Save(stmaster)
            Stock_Global_Level.Update(ddx, stmaster.stockno)
        Catch ex As DatabaseConstraintException
            If ex.ConstraintName = "U_BARCODE_STMASTER" Then
                Throw New Exception($"Item with barcode({stmaster.barcode}) has duplicate when trailing/leading spaces removed")
            ElseIf ex.ConstraintName = "CC_STOCK_SUPPLIER_SCODE" Then
                Throw New Exception($"Item({stmaster.stcode}): Conflict with another on the supplier code")
            Else
                Throw New Exception($"Item({stmaster.stcode}): Conflict {ex.ConstraintName} Error")
            End If
        End Try

        Stock_Supplier.UpdateStMaster(ddx, stmaster.stockno)

        stmaster = Nothing
    End Sub
End Class


Public Class StMasterMaintenance
    Inherits DataTaskBase

    Public Overrides Sub Setup(dtc As DataTaskController)
    End Sub

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Stock Maintenance"
        End Get
    End Property
    Public Overrides Sub Run(ddx As MelreDorContext)
        ReportProgress(0, "Resetting datasold to empty if year = 1")
        ddx.runSQL("UPDATE STMASTER SET datesold = null WHERE extract(year from datesold) = 1")

        ReportProgress(0, "Setting onorder to 0 if below zero")
        ddx.runSQL("UPDATE STMASTER SET onorder = 0 WHERE onorder < 0")

        ReportProgress(0, "Ensure Unit Quantity above 0")
        ddx.runSQL("UPDATE STOCK_UNIT_PRICE SET UNIT_QUANTITY = 1 WHERE UNIT_QUANTITY <= 0")

        ReportProgress(0, "Fix minorder <= 0")
        ddx.runSQL("UPDATE STMASTER SET minorder = 1 WHERE minorder <= 0")

        ReportProgress(0, "Fix stock take not put costprice in stdetail")
        ' For stock take and RTS rows with no cost, cost becomes total value over quantity: debit
        ' 50, credit 0 and qty 5 give 10. A negative qty gives a negative cost, which the next
        ' statement turns positive, so this order must stay.
        ddx.runSQL("UPDATE stdetail SET costprice = (abs(debit)+abs(credit))/qty WHERE qty <> 0 AND costprice = 0 AND (debit > 0 OR credit > 0) AND module IN ('STAKE','RTS')")

        ReportProgress(0, "costprice moet altyd abs number wees")
        ddx.runSQL("UPDATE stdetail SET costprice = abs(costprice) WHERE costprice < 0")

        ReportProgress(0, "Stock - always active if have stock")
        ddx.runSQL("UPDATE stmaster SET isactive = 1 WHERE instock > 0 and isactive <> 1")

        ReportProgress(0, "Stock - set labour to a value")
        ddx.runSQL("UPDATE stmaster SET IS_LABOUR = 1 WHERE IS_LABOUR is null")

        ReportProgress(0, "Stock detail - set empty warehouseno")
        ' Null warehouse numbers on stock, sales order and job card detail rows take the context's
        ' default warehouse.
        ddx.runSQL("UPDATE stdetail SET warehouseno = @warehouseno WHERE warehouseno is null", New With {.warehouseno = ddx.DefaultWarehouseno})

        ReportProgress(0, "Sales order detail - set empty warehouseno")
        ddx.runSQL("UPDATE QU_SALES_ORDER_DETAIL SET sending_warehouseno = @warehouseno WHERE sending_warehouseno is null", New With {.warehouseno = ddx.DefaultWarehouseno})

        ReportProgress(0, "Jobcard detail - set empty warehouseno")
        ddx.runSQL("UPDATE JOBDETAILS SET sending_warehouseno = @warehouseno WHERE sending_warehouseno is null", New With {.warehouseno = ddx.DefaultWarehouseno})

        ddx.runSQL("DELETE FROM STOCK_WAREHOUSE_LEVEL WHERE UNITNO IS NULL")

        ReportProgress(0, "Discontinued False where null")
        ddx.runSQL("UPDATE stmaster SET is_discontinued = 0 WHERE is_discontinued is null")

        ReportProgress(0, "Set numbers to zero where null")
        ddx.runSQL("UPDATE stmaster SET ONORDER_RESERVED = 0 WHERE ONORDER_RESERVED is null")
        ddx.runSQL("UPDATE stmaster SET STOCK_RESERVED = 0 WHERE STOCK_RESERVED is null")
        ddx.runSQL("UPDATE stmaster SET stock_shortage = 0 WHERE stock_shortage is null")
        ddx.runSQL("UPDATE stmaster SET confirmed_demand = 0 WHERE confirmed_demand is null")

        ReportProgress(0, "Remove blank GRV serials")
        ddx.runSQL("delete from ST_GOODS_RECEIVING_SERIAL where SERIAL is null or SERIAL=''")

        ReportProgress(0, "Disable active lots for items without lot tracking selected")
        ' Every lot is set inactive for items whose is_lot_tracking is not 1, and also for lots
        ' whose stockno has no stmaster row.
        ddx.runSQL("UPDATE STOCK_LOT SET active=0 where stockno not in (select stockno from stmaster where is_lot_tracking=1)")

        ReportProgress(0, "Supplier stock codes - normalize case")
        ddx.runSQL("UPDATE Stock_Supplier SET SUPPLIER_STCODE=upper(SUPPLIER_STCODE) where SUPPLIER_STCODE<>upper(SUPPLIER_STCODE) ")

        ReportProgress(0, "Fix Up Stdetail Units")

        ' Finds detail rows whose unit number points at a unit price row of another item, then
        ' looks up a unit of the same name on the detail's own item. Rows with no such name keep
        ' their unit.
        Dim dbl = ddx.getSQLvalues(<sql>
                                                                SELECT detailno,stdetail.stockno,unit_name
FROM stdetail 
INNER JOIN STOCK_UNIT_PRICE ON stdetail.UNITNO = STOCK_UNIT_PRICE.PRICENO 
WHERE not stdetail.stockno = STOCK_UNIT_PRICE.stockno
                                                            </sql>.Value)
        For Each item In dbl
            Dim unitno = Stock_Unit_Price.UnitNoforName(ddx, item("stockno"), item("unit_name"))
            If unitno IsNot Nothing Then
                ddx.runSQL("UPDATE stdetail SET unitno=@unitno WHERE detailno=@detailno", New With {.detailno = item("detailno"), .unitno = unitno.Value})
            End If
        Next

        ReportProgress(0, "Fix Wrong Unit On Master")
        ' Selects items whose main unit row belongs to another item. The where test on the joined
        ' column drops items whose main unit has no row at all, since null never compares as
        ' different.
        Dim stockl = ddx.getSQLScalarValuesInteger(<sql><![CDATA[select stmaster.stockno from stmaster
left join STOCK_UNIT_PRICE on (stmaster.MAIN_UNITNO = STOCK_UNIT_PRICE.PRICENO)
where stmaster.stockno <> STOCK_UNIT_PRICE.stockno]]></sql>.Value)
        For Each st In stockl
            ' The first unit row returned for the item becomes both main and buying unit, and all
            ' of its warehouse level rows move to it. Items with no unit rows are skipped, and
            ' with no order by, the database decides which row is first.
            Dim priceno = ddx.getSQLScalarValuesInteger("select priceno from STOCK_UNIT_PRICE where stockno = @stockno", New With {.stockno = st})
            If priceno.Count > 0 Then
                Dim uno = priceno.First
                ddx.runSQL("UPDATE STMASTER SET MAIN_UNITNO = @unitno,BUYING_UNITNO = @unitno WHERE stockno = @stockno", New With {.stockno = st, .unitno = uno})
                ddx.runSQL("UPDATE STOCK_WAREHOUSE_LEVEL SET UNITNO = @unitno WHERE stockno = @stockno", New With {.stockno = st, .unitno = uno})
            End If
        Next


        ddx.runSQL("UPDATE STMASTER SET REGRESSIONCOEFFICIENT = 0 WHERE REGRESSIONCOEFFICIENT is null")
        ddx.runSQL("UPDATE STMASTER SET nsiitem = 0 WHERE nsiitem is null")
        ddx.runSQL("UPDATE STMASTER SET serviceitem = 0 WHERE serviceitem is null")
        ddx.runSQL("UPDATE STMASTER SET is_discount = 0 WHERE is_discount is null")
        ddx.runSQL("UPDATE STMASTER SET is_consignment = 0 WHERE is_consignment is null")
        ddx.runSQL("UPDATE stock_warehouse SET is_active = 1 WHERE is_active is null")
        Dim NoOfWarehouses = ddx.getSQLvalueInt("select count(*) from stock_warehouse").GetValueOrDefault
        ' With a single warehouse, that warehouse is always made active.
        If NoOfWarehouses = 1 Then
            ddx.runSQL("UPDATE stock_warehouse SET is_active = 1 WHERE is_active = 0 OR is_active is null")
        End If

    End Sub
End Class
End Namespace
