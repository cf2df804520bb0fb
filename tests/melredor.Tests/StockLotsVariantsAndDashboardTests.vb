Imports melredor.Stock
Imports Xunit

''' <summary>
''' Stock-area jobs: the stock changed handler,
''' the .sie/.xlsx document exchange, lots, variants and attributes, job card labour wages and
''' the management dashboard.
''' </summary>
Public Class StockLotsVariantsAndDashboardTests
    Implements IClassFixture(Of StockDatabase)

    Private ReadOnly _f As StockDatabase

    Public Sub New(f As StockDatabase)
        _f = f
    End Sub

    Private Function Folder() As String
        Dim d = IO.Path.Combine(IO.Path.GetTempPath(), "mdsie_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    <Fact>
    Public Sub StockChangedHandler_RecalculatesLevelsAndCost_AndAllocatesOpenJobcards()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim jc As New melredor.Jobcard_.Jobcard
        jc.Init(ddx)
        Dim line = jc.addLine(item.stockno, Nothing)
        line.quantity = 2
        ddx.Save(jc)
        jc.Details.Save(ddx)
        _f.Receive(ddx, item, 5, 4D)
        ddx.runSQL("update stmaster set instock = 99, avecopr = 1 where stockno = @s", New With {.s = item.stockno})
        Dim allocated = Function() ddx.getSQLvalueDecimal("select quantity_allocated from jobdetails where jobdetailno = @j", New With {.j = line.jobdetailno})
        Assert.Equal(0D, allocated())

        Dim h As New StockChangedHandler With {.StockLevelChanged = True, .CostpriceChanged = True, .UpdateJobcards = True}
        h.AddItem(item.stockno)
        h.Run(ddx)

        item = _f.NewContext.Load(Of Stmaster)(item.stockno)
        Assert.Equal(5D, item.instock)
        Assert.Equal(4D, item.avecopr)
        Assert.Equal(1D, item.lastpr)
        Assert.Equal(2D, allocated())
        Assert.Equal(5D, ddx.getSQLvalueDecimal("select quantity_on_hand from stock_global_level where stockno = @s", New With {.s = item.stockno}).Value)
    End Sub

    <Fact>
    Public Sub FileExchange_GoodsReceivingAndTransferSie_ReadBackAsNewDocuments()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim dir = Folder()
        Dim grv = _f.Receive(ddx, item, 4, 3D)

        Dim copy = St_Goods_Receiving.NewFromSIE(ddx, grv.ExportSIE(dir))
        Assert.Equal(_f.SupplierNo, copy.supplierno)
        Dim gl = Assert.Single(copy.Details)
        Assert.Equal(item.stockno, gl.stockno)
        Assert.Equal(4D, gl.quantity_arrived)
        Assert.True(IO.File.Exists(grv.ExportXLSX(dir)))

        Dim wto As New Stock_Wh_Transfer_Order
        wto.Init(ddx)
        wto.sending_warehouseno = _f.Warehouse1
        wto.receiving_warehouseno = _f.Warehouse2
        Dim wl = wto.findOrAddLine(item.stockno)
        wl.quantity_sent = 2
        wl.costprice = 3
        ddx.Save(wto)
        wto.Details.Save(ddx)
        Dim sie = wto.ExportSIE(dir)

        Dim imported = Stock_Wh_Transfer_Order.FromSIEExport(ddx, sie)
        Assert.NotEqual(wto.orderno, imported.orderno)
        Assert.False(imported.is_sent)
        Assert.Equal(_f.Warehouse1, imported.sending_warehouseno)
        Assert.Equal(_f.Warehouse2, imported.receiving_warehouseno)
        Assert.Equal(2D, Assert.Single(imported.Details).quantity_sent)
        Dim received = Assert.Single(St_Goods_Receiving.NewFromSIE(ddx, sie).Details)
        Assert.Equal(2D, received.quantity_arrived)
        Assert.Equal(3D, received.unit_price_exc)
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub Lots_ReceivedPerReference_LevelsPerLot_MergeJoinsThem()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        item.is_lot_tracking = True
        ddx.Save(item)
        For Each r In {("A1", 5D), ("B2", 3D)}
            Dim grv As New St_Goods_Receiving
            grv.Init(ddx)
            grv.supplierno = _f.SupplierNo
            grv.supplier_docno = "LOT" & Guid.NewGuid.ToString("N").Substring(0, 8)
            Dim l = grv.addLine(item.stockno, Nothing)
            l.quantity_arrived = r.Item2
            l.unit_price_exc = 1
            l.lot_reference = r.Item1
            l.Calc()
            grv.Calc()
            grv.Process(ddx)
        Next

        Dim a = Stock_Lot.Find(ddx, item.stockno, " a1 ")
        Dim b = Stock_Lot.Find(ddx, item.stockno, "B2")
        Assert.Equal(5D, Stock_Lot_Warehouse_Level.GetStock_Lot_Warehouse_Level(ddx, a.lotno, _f.Warehouse1).quantity_on_hand)
        Assert.Equal(3D, Stock_Lot_Warehouse_Level.GetStock_Lot_Warehouse_Level(ddx, b.lotno, _f.Warehouse1).quantity_on_hand)

        Stock_Lot.Merge(ddx, b.lotno, a.lotno)
        Assert.Null(Stock_Lot.Find(ddx, item.stockno, "B2"))
        Assert.Equal(8D, Stock_Lot_Warehouse_Level.GetStock_Lot_Warehouse_Level(ddx, a.lotno, _f.Warehouse1).quantity_on_hand)
        Assert.Equal(2, ddx.getSQLvalueInt("select count(*) from st_goods_receiving_detail where lotno = @l and lot_reference = 'A1'", New With {.l = a.lotno}))
    End Sub

    <Fact>
    Public Sub Variants_MatrixMakesOneItemPerValueCombination_DefaultIsTheCheapest()
        Dim ddx = _f.NewContext
        Dim master = _f.NewItem(ddx)
        master.Combinations.Load()
        master.addAttribute("Colour").ValuesCSL = "Red|Blue"
        master.addAttribute("Size").ValuesCSL = "L"
        master.saveAttributes(ddx)
        Assert.Equal(Stock_Attribute.forName(ddx, "colour").stock_attribute_no, Stock_Attribute.forName(ddx, "Colour").stock_attribute_no)

        Dim m As New CreateProductMatrix
        Assert.Equal(2, m.CreateMatrix(ddx, master))
        Assert.Equal(0, m.CreateMatrix(ddx, master))
        Dim combos = ddx.AllWhereProp(Of Stock_Combination)("masterstockno", master.stockno)
        Assert.Equal(2, combos.Count)
        Dim codes = combos.Select(Function(c) ddx.Load(Of Stmaster)(c.linkedstockno).stcode).ToList
        Assert.Contains(master.stcode & "-Red-L", codes)
        Assert.Contains(master.stcode & "-Blue-L", codes)

        Dim cheap = combos.First(Function(c) ddx.Load(Of Stmaster)(c.linkedstockno).stcode.Contains("Blue"))
        For Each c In combos
            ddx.runSQL("update stock_unit_price set pr10_inc = @p where stockno = @s", New With {.p = If(c Is cheap, 40D, 50D), .s = c.linkedstockno})
        Next
        Assert.Equal(cheap.linkedstockno, Stock_Combination.GetDefaultCombo(ddx, master.stockno).linkedstockno)
    End Sub

    <Fact>
    Public Sub JobcardLabour_HoursAndWagesFromTheEmployeesRates()
        Dim ddx = _f.NewContext
        ddx.runSQL("update or insert into c_security_group (secgroupno, description) values (1, 'All') matching (secgroupno)")
        Dim emp As New melredor.Employee.Employees
        emp.Init()
        emp.empcode = "fitter"
        emp.securitygroupno = 1
        emp.worknormal = 150
        emp.overnormal = 200
        ddx.Save(emp)
        Dim labour = _f.NewItem(ddx)
        labour.is_labour = True
        ddx.Save(labour)
        _f.App.UserLoggedInNo = emp.empno
        Try
            Dim jc As New melredor.Jobcard_.Jobcard
            jc.Init(ddx)
            Dim line = jc.addLine(labour.stockno, Nothing)
            Dim lb = Assert.Single(line.Labour)
            Assert.Equal(emp.empno, lb.employeeno)
            lb.minutes_booked = 90
            lb.minutes_worked = 100
            lb.minutes_overtime = 30
            ddx.Save(jc)
            jc.Details.Save(ddx)

            lb = Assert.Single(_f.NewContext.Load(Of melredor.Jobcard_.Jobdetails)(line.jobdetailno).Labour)
            Assert.Equal(1.5D, lb.HoursBooked)
            Assert.Equal(10D, lb.Difference)
            Assert.Equal(250.5D, lb.WagesNormal)
            Assert.Equal(100D, lb.WagesOvertime)
        Finally
            _f.App.UserLoggedInNo = 0
        End Try
    End Sub

    <Fact>
    Public Sub Dashboard_StockValueFromLedgerAndItems_DifferenceFixJournal()
        ' The stock account must carry the stock account type for the ledger side to be read.
        Dim ddx = _f.NewContext
        ddx.runSQL("update or insert into glacctype (acctype, accountingtype) values (@t, 'A') matching (acctype)", New With {.t = melredor.GL.Glacctype.Stock})
        ddx.runSQL("update glaccount set acctype = @t where accountno = @a", New With {.t = melredor.GL.Glacctype.Stock, .a = ddx.Config.getConfigInt("gl.acc.stock")})
        Dim run = Function()
                      Dim d As New melredor.Dashboard.DashboardMain
                      d.Run(_f.NewContext)
                      Assert.NotNull(d.SharedD.BalanceSheet12.Balance)
                      Return d.GetElement(Of melredor.Dashboard.StockDashboard)()
                  End Function
        Dim before = run()
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 5, 4D)
        Dim ajno = melredor.Dashboard.StockDashboard.StockValue_Difference_Fix(ddx, -7)
        Dim aj = ddx.Load(Of melredor.GL.Gl_Adjustmentjournal)(ajno)
        aj.Detail.Load(ddx, False)
        aj.Process(ddx)

        Dim after = run()
        Assert.Equal(13D, after.StockValue_GL - before.StockValue_GL)
        Assert.Equal(20D, after.StockValue_AvgCostInStock - before.StockValue_AvgCostInStock)
        Assert.Equal(7D, after.StockValue_Difference - before.StockValue_Difference)
    End Sub

    <Fact>
    Public Sub Alerts_ReorderLevel_PurchaseOrdersAwaitingApproval_OldSalesOrders()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 2, 1D)
        ddx.runSQL("update stmaster set reorderlevel = 2 where stockno = @s", New With {.s = item.stockno})
        ' Both alerts are turned on by their machine-local settings.
        _f.App.siConfig.setConfig("stock.levels.alert", "True")
        _f.App.siConfig.setConfig("stock.purchaseorder.approval.alert_approvals_needed", "True")
        Assert.Equal("There are 1 items below the Reorder Level", New StockLevelAlert().HasAlert(ddx).Message)

        _f.App.siConfig.setConfig("stock.puchaseorder.approval.threshold", "100")
        For Each qty In {10D, 1D}
            Dim po As New St_Order
            po.Init(ddx)
            po.supplierno = _f.SupplierNo
            Dim l = po.addLine(item.stockno, Nothing)
            l.quantity = qty
            l.unit_price_exc = 20
            l.Calc()
            po.Calc()
            ddx.Save(po)
        Next
        Assert.Equal("1 Purchase Order(s) need approval", New PurchaseOrderApprovalsNeededAlert().HasAlert(ddx).Message)

        _f.App.siConfig.setConfig("salesorder.alert.olderthanx", "10")
        For Each age In {10, 11}
            ddx.runSQL("insert into qu_sales_order (orderdate, is_complete, is_cancelled) values (@d, 0, 0)", New With {.d = Today.AddDays(-age)})
        Next
        Assert.Equal("1 Sales Orders older than 10 days", New SalesOrder_Alert().HasAlert(ddx).Message)
    End Sub

End Class
