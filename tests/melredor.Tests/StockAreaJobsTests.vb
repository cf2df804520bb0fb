Imports melredor.Stock
Imports melredor.Supplier
Imports Xunit

''' <summary>
''' The stock, supplier, quote and job card jobs: the
''' backend server's stock tasks, the archiver's summaries, the integrations' lookups and the
''' purchase order, supplier and transfer paths that move stock or post to the ledgers.
''' </summary>
Public Class StockAreaJobsTests
    Implements IClassFixture(Of StockDatabase)

    Private ReadOnly _f As StockDatabase
    Private Shared _n As Integer

    Public Sub New(f As StockDatabase)
        _f = f
    End Sub

    Private Function OnHand(ddx As melredor.MelreDorContext, stockno As Integer, Optional wh As Integer? = Nothing) As Decimal
        Return StMasterStatic.Calculate_StockOnHand(ddx, stockno, wh)
    End Function

    Private Function NewSupplier(ddx As melredor.MelreDorContext) As Crmaster
        _n += 1
        Return Crmaster.forSupplierCode(ddx, "AREA" & _n, True)
    End Function

    ''' <summary>
    ''' Logs a new employee in, as the desktop always has one (cancel and reverse note the user).
    ''' </summary>
    Private Function LogIn(ddx As melredor.MelreDorContext) As melredor.Employee.Employees
        ddx.runSQL("update or insert into c_security_group (secgroupno, description) values (1, 'All') matching (secgroupno)")
        _n += 1
        Dim emp As New melredor.Employee.Employees
        emp.Init()
        emp.empcode = "clerk" & _n
        emp.securitygroupno = 1
        ddx.Save(emp)
        _f.App.UserLoggedInNo = emp.empno
        Return emp
    End Function

    <Fact>
    Public Sub NightlyStockTasks_RepairAndRecalculateTheItem()
        ' As the server's StockCheckStockLevelsTask: maintenance, recalculation and forecast.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 6, 2D)
        ddx.runSQL("update stmaster set instock = 99, onorder = -4 where stockno = @s", New With {.s = item.stockno})

        Dim runner As New melredor.DataTaskController()
        runner.addTask(New StMasterMaintenance())
        runner.addTask(New StMasterRecalcMaintenance(New List(Of Integer) From {item.stockno}))
        runner.addTask(New Forecasting.DemandForecastDataTask())
        Dim failure As Exception = Nothing
        AddHandler runner.ExceptionHappened, Sub(ex) failure = ex
        runner.Run(ddx)

        Assert.Null(failure)
        item = _f.NewContext.Load(Of Stmaster)(item.stockno)
        Assert.Equal(6D, item.instock)
        Assert.Equal(0D, item.onorder)
    End Sub

    <Fact>
    Public Sub GlobalLevel_TableEventsRefreshTheItemAndAreCleared()
        ' As the server's TableEventTask: install the subscription, move stock, process.
        Dim ddx = _f.NewContext
        Dim upd As New StockGlobalLevelSubscriberUpdater()
        ddx.BeginSave()
        upd.Install(ddx)
        ddx.EndSave()
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 7, 3D)
        Assert.Contains(item.stockno, StockGlobalLevelSubscriberUpdater.GetPendingStockNos(ddx))

        Dim result = upd.Process(ddx)
        Assert.True(result.RowCount > 0)
        Assert.Empty(StockGlobalLevelSubscriberUpdater.GetPendingStockNos(ddx))
        Assert.Equal(7D, Stock_Global_Level.GetOrCreate(ddx, item.stockno).quantity_on_hand)
    End Sub

    <Fact>
    Public Sub StockDaySummary_AndMovement_FollowTheReceipts()
        ' As the server's summary task (pending days) and the archiver (reset).
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 4, 1D)
        _f.Receive(ddx, item, 5, 1D)
        Dim summed = Function() ddx.getSQLvalueDecimal("select sum(quantity) from stdetail_summary_day where stockno = @s", New With {.s = item.stockno})

        Call New StDetailSummary(False).Run(ddx)
        Assert.Equal(0, StDetailSummary.PendingCount(ddx, item.stockno))
        Assert.Equal(9D, summed())
        Call New StDetailSummary(True).Run(ddx)
        Assert.Equal(9D, summed())

        Dim mv As New StockMovement With {.FilterStockNo = item.stockno, .FromDateTime = Today.AddDays(-1), .ToDateTime = Today.AddDays(1)}
        mv.Run(ddx)
        Dim one = Assert.Single(mv.Details)
        Assert.Equal(0D, one.OpeningOnHand)
        Assert.Equal(9D, one.ClosingOnHand)
        Assert.Equal(2, one.Movements.Count)
    End Sub

    <Fact>
    Public Sub StockDaySummary_WarehouseWithNoMovementsLeftThatDay_IsZeroed()
        ' 4 stay in warehouse 1; the 5 moved to warehouse 2 are then removed again.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 4, 1D)
        _f.Receive(ddx, item, 5, 1D)
        ddx.runSQL("update stdetail set warehouseno = @w where stockno = @s and qty = 5", New With {.w = _f.Warehouse2, .s = item.stockno})
        Call New StDetailSummary(False).Run(ddx)
        ddx.runSQL("delete from stdetail where stockno = @s and warehouseno = @w", New With {.w = _f.Warehouse2, .s = item.stockno})

        Call New StDetailSummary(False).Run(ddx)
        Assert.Equal(4D, ddx.getSQLvalueDecimal("select sum(quantity) from stdetail_summary_day where stockno = @s", New With {.s = item.stockno}))
    End Sub

    <Fact>
    Public Sub PurchaseOrder_ReceivedInFull_IsArrivedAndCannotBeCancelled()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim po As New St_Order
        po.Init(ddx)
        po.supplierno = _f.SupplierNo
        po.warehouseno = _f.Warehouse1
        Dim l = po.addLine(item.stockno, Nothing)
        l.quantity = 4
        l.unit_price_exc = 10
        l.Calc()
        po.Calc()
        po.Process(ddx)
        Assert.Equal(4D, ddx.Load(Of Stmaster)(item.stockno).onorder)

        Dim grv As New St_Goods_Receiving
        grv.InitfromOrder(ddx, po.orderno)
        grv.supplier_docno = "PO" & po.orderno
        Assert.Equal(4D, grv.Details(0).quantity_arrived)
        grv.Details(0).Calc()
        grv.Calc()
        grv.Process(ddx)

        po = ddx.Load(Of St_Order)(po.orderno)
        Assert.True(po.is_arrived)
        Assert.Equal(4D, OnHand(ddx, item.stockno, _f.Warehouse1))
        Assert.Equal(4D, Stock_Warehouse_Level.GetLevels(ddx, item.stockno).Sum(Function(w) w.quantity_on_hand))
        Assert.Equal(0D, ddx.Load(Of Stmaster)(item.stockno).onorder)
        Assert.Throws(Of melredor.InvalidBizException)(Sub() po.Cancel(ddx))
    End Sub

    <Fact>
    Public Sub PurchaseOrderLine_ArrivedQuantityNull_IsAllOutstandingAndOnOrder()
        ' 4 ordered, arrived stored as null (nothing received yet): 4 outstanding, 4 on order.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim po As New St_Order
        po.Init(ddx)
        po.supplierno = _f.SupplierNo
        po.warehouseno = _f.Warehouse1
        Dim l = po.addLine(item.stockno, Nothing)
        l.quantity = 4
        l.unit_price_exc = 10
        l.Calc()
        po.Calc()
        po.Process(ddx)
        ddx.runSQL("update st_order_detail set quantity_arrived = null where orderno = @orderno", New With {po.orderno})

        Dim q As New melredor.Queries.stock_order_detail_lookup_qry(ddx)
        q.AddWhere("orderno", po.orderno)
        q.Run()
        Assert.Equal(4D, Assert.Single(q.List).quantity_outstanding)
        Assert.Equal(4D, item.Calculated_OnPurchaseOrder(ddx))
    End Sub

    <Fact>
    Public Sub OrderMaker_OneOrderPerSupplier_WithTheQuantitiesSummed()
        Dim ddx = _f.NewContext
        Dim a = _f.NewItem(ddx)
        Dim b = _f.NewItem(ddx)
        b.supplierno = NewSupplier(ddx).creditorno
        ddx.Save(b)
        Dim maker As New St_OrderMaker
        maker.AddItem(ddx, _f.Warehouse1, a.stockno, 5)
        maker.AddItem(ddx, _f.Warehouse1, a.stockno, 3)
        maker.AddItem(ddx, _f.Warehouse1, b.stockno, 2)
        maker.AddItem(ddx, _f.Warehouse1, b.stockno, 0)
        Dim orders = maker.Generate(ddx, "Planned")

        Assert.Equal(2, orders.Count)
        Dim forA = orders.Single(Function(o) o.supplierno = _f.SupplierNo)
        Assert.Equal(8D, Assert.Single(forA.Details).quantity)
        Assert.Equal(10D, ddx.getSQLvalueDecimal("select sum(quantity) from st_order_detail where stockno in (@a, @b)", New With {.a = a.stockno, .b = b.stockno}))
    End Sub

    <Fact>
    Public Sub TransferOrderMaker_OneOrderPerReceivingWarehouse_FromTheSameSender()
        ' Warehouse 1 holds the stock; warehouses 2 and 3 each ask for their own quantity.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 10, 1D)
        Dim wh3 As New Stock_Warehouse With {.name = "Third " & item.stockno}
        ddx.Save(wh3)
        Dim maker As New Stock_Wh_Transfer_OrderMaker
        maker.AddItem(ddx, _f.Warehouse2, item.stockno, 2)
        maker.AddItem(ddx, wh3.warehouseno, item.stockno, 3)
        Dim orders = maker.Generate(ddx, "Planned")

        Assert.Equal(2, orders.Count)
        Assert.Equal(2D, Assert.Single(orders.Single(Function(o) o.receiving_warehouseno = _f.Warehouse2).Details).quantity_requested)
        Assert.Equal(3D, Assert.Single(orders.Single(Function(o) o.receiving_warehouseno = wh3.warehouseno).Details).quantity_requested)
    End Sub

    <Fact>
    Public Sub ImportLookups_FindOrCreateByName()
        ' As the price list and shop imports: group path, warehouse, status and supplier by name.
        Dim ddx = _f.NewContext
        Dim sub1 = Stgroups.forNameDelim(ddx, "Tools > Hand", ">"c)
        Assert.Equal(sub1.groupno, Stgroups.forNameDelim(ddx, "TOOLS>hand", ">"c).groupno)
        Assert.Equal(Stgroups.forName(ddx, "Tools").groupno, sub1.parentno)

        Dim wh = Stock_Warehouse.forName(ddx, "Shop Floor")
        Assert.Equal(wh.warehouseno, Stock_Warehouse.forName(ddx, "Shop Floor").warehouseno)
        Dim st = Stock_Status.forName(ddx, "Active")
        Assert.Equal(st.__primarykey, Stock_Status.forName(ddx, "ACTIVE").__primarykey)

        Assert.Null(Crmaster.forSupplierCode(ddx, "NEWSUPPLIER-CODE-LONGER", False))
        Dim sup = Crmaster.forSupplierCode(ddx, "NEWSUPPLIER-CODE-LONGER", True)
        Assert.Equal("NEWSUPPLIER-CODE-LON", sup.crcode)
        Assert.Equal(sup.creditorno, Crmaster.forSupplierCode(ddx, "newsupplier-code-lon").creditorno)
    End Sub

    <Fact>
    Public Sub SupplierPriceList_LinksTheItemAndRecordsTheLastPurchase()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim sup = NewSupplier(ddx)
        Assert.Null(Stock_Supplier.ForStockSupplier(ddx, item.stockno, sup.creditorno))
        Stock_Supplier.setSupplierList(ddx, item.stockno, sup.creditorno, "abc-1", 42D, Today, stock_onhand:=3)
        Stock_Supplier.UpdateLastBought(ddx, item.stockno, sup.creditorno, Today)

        Dim link = Stock_Supplier.ForStockSupplier(ddx, item.stockno, sup.creditorno)
        Assert.Equal("ABC-1", link.supplier_stcode)
        Assert.Equal(42D, link.list_price)
        Assert.True(link.has_stock)
        Assert.Equal(Today, link.last_purchased.Value)
    End Sub

    <Fact>
    Public Sub BillOfMaterials_QuantityCanBeMade_FromTheComponentsOnHand()
        ' 7 components on hand, 2 a product: 3 can be made.
        Dim ddx = _f.NewContext
        Dim comp = _f.NewItem(ddx)
        _f.Receive(ddx, comp, 7, 4D)
        Dim bom = _f.NewBom(ddx, comp, 2)
        Assert.Equal(3D, St_Bill_Of_Material.QuantityCanBeMade(ddx, bom.stockno))
    End Sub

    <Fact>
    Public Sub BranchSpecial_WinsOverTheUnitsOwnSpecial()
        ' As the shop exports (UtilPricing.GetSpecial): the branch's active special comes first.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim unit = item.Main_Unit
        Dim branch = ddx.Load(Of melredor.Common.C_Branches)(CInt(_f.App.siConfig.getConfig("branch.default")))
        Assert.False(UtilPricing.GetSpecial(ddx, unit, branch).special_active)

        Dim bs As New Stock_Branch_Special With {._ddx = ddx, .unitno = unit.priceno, .branchno = branch.branchno,
            .special_begin = Today, .special_end = Today.AddDays(1)}
        bs.special_exc = 50
        ddx.Save(bs)
        ddx = _f.NewContext ' the lookup above keeps "no special" in the context's cache
        Assert.True(Stock_Branch_Special.IsActive(ddx, unit.priceno, branch.branchno))
        Dim sp = UtilPricing.GetSpecial(ddx, unit, branch)
        Assert.True(sp.special_active)
        Assert.Equal(50D, sp.special_exc)
        Assert.Equal(57.5D, sp.special_inc)
    End Sub

    <Fact>
    Public Sub CheckStockLevels_ListsOnlyTheItemOutOfBalance()
        Dim ddx = _f.NewContext
        Dim good = _f.NewItem(ddx)
        _f.Receive(ddx, good, 2, 1D)
        Dim bad = _f.NewItem(ddx)
        _f.Receive(ddx, bad, 2, 1D)
        ddx.runSQL("update stmaster set instock = 5 where stockno = @s", New With {.s = bad.stockno})

        Dim chk As New Operations.CheckStockLevels()
        chk.Run(ddx)
        Dim found = chk.ResultValues.Where(Function(r) r.HasValue).Select(Function(r) r.Value).ToList
        Assert.Contains(bad.stockno, found)
        Assert.DoesNotContain(good.stockno, found)
    End Sub

    <Fact>
    Public Sub SupplierMerge_MovesTheLedgerAndItemsToTheMainSupplier()
        Dim ddx = _f.NewContext
        Dim main = NewSupplier(ddx)
        Dim old = NewSupplier(ddx)
        Dim item = _f.NewItem(ddx)
        item.supplierno = old.creditorno
        ddx.Save(item)
        Dim grv As New St_Goods_Receiving
        grv.Init(ddx)
        grv.supplierno = old.creditorno
        grv.supplier_docno = "MRG" & old.creditorno
        Dim line = grv.addLine(item.stockno, Nothing)
        line.quantity_arrived = 2
        line.unit_price_exc = 10
        line.Calc()
        grv.Calc()
        grv.Process(ddx)

        Call New SupplierMerge(main.creditorno).MergeFrom(ddx, old.creditorno)
        Assert.Equal(0D, Crmaster.BalanceAtDate(ddx, old.creditorno))
        Assert.Equal(23D, Crmaster.BalanceAtDate(ddx, main.creditorno))
        Assert.Equal(main.creditorno, ddx.Load(Of Stmaster)(item.stockno).supplierno)
    End Sub

    <Fact>
    Public Sub SupplierJournal_Reverse_TakesThePaymentOffTheLedger()
        Dim ddx = _f.NewContext
        Dim sup = NewSupplier(ddx)
        Dim bank As New melredor.GL.Glaccount With {.description = "Bank " & sup.crcode, .allowpost = True}
        ddx.Save(bank)
        ' Paid from the cash control account, so the journal also writes a till transaction.
        _f.App.siConfig.setConfig("gl.acc.cashcontrol", CStr(bank.accountno))
        Dim j As New Cr_Journal
        j.Init(ddx)
        j.jtype = "P"
        Dim l = j.addLine()
        l.supplierno = sup.creditorno
        l.glaccno = bank.accountno
        l.vattypeno = ddx.getSQLvalueInt("select vatno from c_vattable where identification = 'N'")
        l.debit = 20
        Assert.Throws(Of melredor.InvalidBizException)(Sub() j.Reverse(ddx))
        j.Process(ddx)
        Dim audit = j.auditno
        Assert.Equal(-20D, Crmaster.BalanceAtDate(ddx, sup.creditorno))

        LogIn(ddx)
        Try
            j.Reverse(ddx)
        Finally
            _f.App.UserLoggedInNo = 0
        End Try
        Assert.False(j.completed)
        Assert.Equal(0D, Crmaster.BalanceAtDate(ddx, sup.creditorno))
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from gldetail where auditno = @a", New With {.a = audit}))
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from inv_till_transaction where auditno = @a", New With {.a = audit}))
    End Sub

    <Fact>
    Public Sub SalesOrder_Cancel_ReleasesTheReservedStock_AndNotesWhoCancelled()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 5, 2D)
        Dim emp = LogIn(ddx)
        Try
            Dim so As New melredor.Quote.Qu_Sales_Order
            so.Init(ddx)
            so.addLine(item.stockno, Nothing).quantity = 3
            so.Calc()
            ddx.Save(so)
            so.Details.Save(ddx)
            Assert.True(so.AutoAllocate)
            Assert.Equal(3D, ddx.Load(Of Stmaster)(item.stockno).confirmed_demand)

            so.Cancel(ddx)
            Assert.True(so.is_cancelled)
            Assert.StartsWith("Cancelled by " & emp.empcode, so.internal_note)
            Assert.Equal(0D, ddx.Load(Of Stmaster)(item.stockno).confirmed_demand)
        Finally
            _f.App.UserLoggedInNo = 0
        End Try
    End Sub

    <Fact>
    Public Sub WarehouseTransfer_Approve_OnlyBeforeSending()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 3, 1D)
        Dim wto As New Stock_Wh_Transfer_Order
        wto.Init(ddx)
        wto.sending_warehouseno = _f.Warehouse1
        wto.receiving_warehouseno = _f.Warehouse2
        wto.OmitTransitOK = True
        wto.transit_warehouseno = Nothing
        wto.findOrAddLine(item.stockno).quantity_sent = 2
        wto.Approve(ddx)
        Assert.True(wto.is_approved)
        Assert.Equal(1, ddx.getSQLvalueInt("select count(*) from stock_wh_transfer_order where orderno = @o and is_approved = 1", New With {.o = wto.orderno}))
        wto.Send(ddx)
        Assert.Throws(Of melredor.InvalidBizException)(Sub() wto.Approve(ddx))
    End Sub

    <Fact>
    Public Sub DemandForecast_LeastSquaresExtendsTheSalesLine()
        ' Sales of 2, 4 and 6: the line Y = 2X + 2 gives 8 next month; a falling line stops at 0.
        Dim pts = {2D, 4D, 6D}.Select(Function(y, x) New Forecasting.Datapoint(x, y)).ToList
        Dim ls As New Forecasting.LeastSquares(pts)
        Assert.Equal(8D, ls.Extend(pts, 1).Y)
        Dim down = {6D, 3D, 0D}.Select(Function(y, x) New Forecasting.Datapoint(x, y)).ToList
        Dim p = New Forecasting.LeastSquares(down).Extend(down, 1)
        Assert.Equal(0D, p.Y)
        Assert.Equal(-3D, p.Forecast)
    End Sub

    <Fact>
    Public Sub DemandForecast_FlatSales_KeepEveryPointWhenDroppingOutliers()
        ' Sales of 5 every month have no spread, so no month lies outside it.
        Dim flat As New Forecasting.DatapointList({5D, 5D, 5D}.Select(Function(y, x) New Forecasting.Datapoint(x, y)))
        Assert.Equal(3, flat.WithOutOutliers2xStdDev().Count)
        Assert.Equal(3, flat.WithOutOutliers1xStdDev().Count)
    End Sub

    <Fact>
    Public Sub DemandForecast_AbsoluteAverageError_DoesNotLetErrorsCancel()
        ' After the first point, one month is 10% over its forecast and one 10% under.
        Dim pts = {100D, 100D, 100D}.Select(Function(y, x) New Forecasting.Datapoint(x, y)).ToList
        pts(1).Forecast = 90D
        pts(2).Forecast = 110D
        Assert.Equal(0D, Forecasting.Datapoint.AvgError(pts))
        Assert.Equal(10D, Forecasting.Datapoint.AvgErrorAbs(pts))
    End Sub

    <Fact>
    Public Sub DemandForecast_MergingWarehouses_LeavesEachWarehousesSalesAsTheyWere()
        Dim month = New Date(2024, 1, 1)
        Dim a As New Forecasting.DatapointList From {New Forecasting.Datapoint(0, 4D) With {.Datum = month, .Sales_Units = 4D}}
        Dim b As New Forecasting.DatapointList From {New Forecasting.Datapoint(0, 6D) With {.Datum = month, .Sales_Units = 6D}}
        Dim total As New Forecasting.DatapointList
        total.AddMerge(a)
        total.AddMerge(b)
        Assert.Equal(10D, total(0).Y)
        Assert.Equal(10D, total(0).Sales_Units)
        Assert.Equal(4D, a(0).Y)
        Assert.Equal(4D, a(0).Sales_Units)
    End Sub

    <Fact>
    Public Sub StockLabels_TransferOrderLine_PrintsTheItemsOwnLabelCount()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 3, 1D)
        ddx.runSQL("update stmaster set labels_to_print = 3 where stockno = @s", New With {.s = item.stockno})
        Dim wto As New Stock_Wh_Transfer_Order
        wto.Init(ddx)
        wto.sending_warehouseno = _f.Warehouse1
        wto.receiving_warehouseno = _f.Warehouse2
        wto.OmitTransitOK = True
        wto.transit_warehouseno = Nothing
        wto.findOrAddLine(item.stockno).quantity_sent = 2
        ddx.BeginSave()
        ddx.Save(wto)
        wto.Details.Save(ddx)
        ddx.EndSave()
        Dim rows = melredor.Queries.stock_label_ext.from(_f.NewContext, ddx.Load(Of Stock_Wh_Transfer_Order)(wto.orderno))
        Assert.Single(rows)
        Assert.Equal(3, rows(0).labels_to_print.Value)
        Assert.Equal(2D, rows(0).ArrivedQty)
    End Sub

    <Fact>
    Public Sub JobcardMaintenance_CompletesInvoicedCards_AndKeepsTheLastFeedback()
        Dim ddx = _f.NewContext
        Dim jc As New melredor.Jobcard_.Jobcard
        jc.Init(ddx)
        ddx.Save(jc)
        ddx.runSQL("insert into inv_invoice (jobcardno) values (@j)", New With {.j = jc.jobno})
        For i = 1 To 2
            ddx.runSQL("insert into db_service_feedback (jobcardno) values (@j)", New With {.j = jc.jobno})
        Next
        Call New melredor.Jobcard_.JobcardMaintenance().Run(ddx)
        Assert.Equal(1, ddx.getSQLvalueInt("select count(*) from jobcard where jobno = @j and completed = 1 and invoiceno is not null", New With {.j = jc.jobno}))
        Assert.Equal(1, ddx.getSQLvalueInt("select count(*) from db_service_feedback where jobcardno = @j", New With {.j = jc.jobno}))
    End Sub

End Class
