Imports melredor.Common
Imports melredor.GL
Imports melredor.Stock
Imports Xunit

' Main.StartUp sets one application for the whole process (Stock_Take.Process and other jobs
' open their own contexts through it), so test classes must not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A test database (TestDatabase) started as the melredor application in trial mode, with the
''' few records the stock jobs need: a tax system with output, input and not-applicable VAT, GL
''' accounts set in the settings, a branch on the seeded warehouse plus a second warehouse, a
''' stock group and a supplier.
''' </summary>
Public Class StockDatabase
    Implements IDisposable

    Public ReadOnly Db As New TestDatabase
    Public ReadOnly App As AppCore.AppClass
    Public ReadOnly Warehouse1 As Integer
    Public ReadOnly Warehouse2 As Integer
    Public ReadOnly GroupNo As Integer
    Public ReadOnly SupplierNo As Integer
    Private _n As Integer = 0

    Public Sub New()
        App = New AppCore.AppClass("127.0.0.1", Db.Path)
        melredor.Main.StartUp(App)
        Dim ddx = NewContext()
        ddx.BeginSave()
        Dim ts As New C_Tax_System With {.description = "VAT"}
        ddx.Save(ts)
        Dim vats As New Dictionary(Of String, Integer)
        For Each v In {New With {.k = "O", .r = 15D}, New With {.k = "I", .r = 15D}, New With {.k = "N", .r = 0D}}
            Dim vt As New C_Vattable With {.description = v.k, .identification = v.k, .vatkode = v.k, .rate = v.r / 100, .rate_per = v.r, .taxsystemno = ts.taxsystemno}
            ddx.Save(vt)
            vats(v.k) = vt.vatno
        Next
        Dim accounts As New Dictionary(Of String, Integer)
        For Each a In {"gl.acc.stock", "gl.acc.stockadj", "gl.acc.crcontrol", "gl.acc.vat.input", "gl.acc.vat.output", "gl.acc.cos", "gl.acc.sales"}
            Dim acc As New Glaccount With {.description = a, .allowpost = True}
            ddx.Save(acc)
            accounts(a) = acc.accountno
        Next
        Warehouse1 = CInt(ddx.getSQLvalueInt("select min(warehouseno) from stock_warehouse"))
        Dim br As New C_Branches With {.branch_name = "Main", .warehouseno = Warehouse1}
        ddx.Save(br)
        Dim wh2 As New Stock_Warehouse With {.name = "Second", .branchno = br.branchno}
        ddx.Save(wh2)
        Warehouse2 = wh2.warehouseno
        Dim grp As New Stgroups With {.description = "Goods", .rmonths = 3, .maximum_line_discount = 100,
            .accountno_stock = accounts("gl.acc.stock"), .accountno_stockadj = accounts("gl.acc.stockadj"),
            .accountno_cos = accounts("gl.acc.cos"), .accountno_sales = accounts("gl.acc.sales")}
        ddx.Save(grp)
        GroupNo = grp.groupno
        Dim cur As New C_Currency With {.description = "Rand", .iso_currency_code = "ZAR", .base_roe = 1, .is_active = True}
        ddx.Save(cur)
        ddx.EndSave()

        Dim cfg = App.siConfig
        cfg.setConfig("tax.system", CStr(ts.taxsystemno))
        cfg.setConfig("app.currency.default", CStr(cur.currencyno))
        cfg.setConfig("branch.default", CStr(br.branchno))
        cfg.setConfig("stock.newitem.vat.sale", CStr(vats("O")))
        cfg.setConfig("stock.newitem.vat.purchase", CStr(vats("I")))
        For Each kv In accounts
            cfg.setConfig(kv.Key, CStr(kv.Value))
        Next

        ddx = NewContext()
        Dim sup As New melredor.Supplier.Crmaster
        sup.Init(ddx)
        sup.nametrading = "Supplier One"
        sup.crcode = "SUP1"
        ddx.BeginSave()
        ddx.Save(sup)
        ddx.EndSave()
        SupplierNo = sup.creditorno
    End Sub

    Public Function NewContext() As melredor.MelreDorContext
        Return melredor.Main.newMelreDorContext()
    End Function

    ''' <summary>
    ''' A new saved stock item (unit "Each") in the test group from the test supplier.
    ''' </summary>
    Public Function NewItem(ddx As melredor.MelreDorContext) As Stmaster
        _n += 1
        Dim s As New Stmaster
        s.Init(ddx)
        s.stcode = "ITEM" & _n
        s.barcode = "600100" & _n
        s.description1 = "Item " & _n
        s.groupno = GroupNo
        s.supplierno = SupplierNo
        s.supplierstno = "S" & _n
        Assert.True(s.isValid, s.Error)
        ddx.BeginSave()
        ddx.Save(s)
        ddx.EndSave()
        Return ddx.Load(Of Stmaster)(s.stockno)
    End Function

    ''' <summary>
    ''' A new product item made of perProduct of the component (per batch, where given): its bill of materials.
    ''' </summary>
    Public Function NewBom(ddx As melredor.MelreDorContext, component As Stmaster, perProduct As Decimal, Optional batch As Decimal? = Nothing) As St_Bill_Of_Material
        Dim product = NewItem(ddx)
        product.bom = True
        ddx.Save(product)
        ddx.BeginSave()
        Dim bom = St_Bill_Of_Material.forStockItem(ddx, product.stockno)
        If batch.HasValue Then bom.quantity = batch
        bom.addLine(component.stockno, Nothing).quantity_raw = perProduct
        ddx.Save(bom)
        bom.Components.Save(ddx)
        ddx.EndSave()
        Return bom
    End Function

    ''' <summary>
    ''' Receives qty of the item into warehouse 1 at the unit price (no VAT on the line amounts'
    ''' rounding) and posts it.
    ''' </summary>
    Public Function Receive(ddx As melredor.MelreDorContext, item As Stmaster, qty As Decimal, price As Decimal) As St_Goods_Receiving
        Dim grv As New St_Goods_Receiving
        grv.Init(ddx)
        grv.supplierno = SupplierNo
        grv.supplier_docno = "INV" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim line = grv.addLine(item.stockno, Nothing)
        line.quantity_arrived = qty
        line.unit_price_exc = price
        line.Calc()
        grv.Calc()
        grv.Process(ddx)
        Return grv
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Dispose()
    End Sub
End Class

Public Class StockTests
    Implements IClassFixture(Of StockDatabase)

    Private ReadOnly _f As StockDatabase

    Public Sub New(f As StockDatabase)
        _f = f
    End Sub

    Private Function InStock(ddx As melredor.MelreDorContext, stockno As Integer, Optional wh As Integer? = Nothing) As Decimal
        Return StMasterStatic.Calculate_StockOnHand(ddx, stockno, wh)
    End Function

    <Fact>
    Public Sub StockInfo_FindsItemByBarcode_WithItsMainUnit()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim found = melredor.ItemFinder.FindByScancode(ddx, item.barcode, False)
        Assert.Equal(item.stockno, found.stockno)
        Assert.Equal("Each", ddx.Load(Of Stmaster)(found.stockno).Main_Unit.unit_name)
    End Sub

    <Fact>
    Public Sub GoodsReceiving_PostsStockSupplierAndBalancedLedger()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim grv = _f.Receive(ddx, item, 10, 5D)

        Assert.True(grv.completed)
        Assert.Equal(10D, InStock(ddx, item.stockno, _f.Warehouse1))
        Assert.Equal(10D, ddx.Load(Of Stmaster)(item.stockno).instock)
        Assert.Equal(50D, ddx.getSQLvalueDecimal("select sum(debit) from stdetail where module = 'GRV' and docrefno = @g", New With {.g = grv.grvno}))
        Assert.Equal(57.5D, ddx.getSQLvalueDecimal("select sum(credit) from crdetail where module = 'GRV' and docrefno = @g", New With {.g = grv.grvno}))
        Assert.Equal(0D, ddx.getSQLvalueDecimal("select sum(debit) - sum(credit) from gldetail where auditno = @a", New With {.a = grv.auditno}))
        Assert.Throws(Of melredor.InvalidBizException)(Sub() grv.Process(ddx))
    End Sub

    <Fact>
    Public Sub AverageCost_And_FIFO_FollowTheReceipts()
        ' 10 @ 5 then 5 @ 8: average 6; the newest 12 on hand at FIFO are 5 x 8 + 7 x 5 = 75.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 10, 5D)
        _f.Receive(ddx, item, 5, 8D)
        Assert.Equal(6D, ddx.Load(Of Stmaster)(item.stockno).avecopr)
        Assert.Equal(75D, StMasterStatic.FIFO(ddx, item.stockno, 12, Nothing))
    End Sub

    <Fact>
    Public Sub StockAdjustment_PostsTheQuantityChange()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 4, 10D)

        Dim adj As New St_Adjustment
        adj.Init(ddx)
        Dim line = adj.addLine(item.stockno, Nothing)
        Assert.Equal(4D, line.onhand)
        line.quantity = 7
        Assert.Equal(3D, line.quantitydiff)
        adj.Process(ddx)

        Assert.NotNull(adj.auditno)
        Assert.Equal(7D, InStock(ddx, item.stockno, _f.Warehouse1))
        Assert.Equal(30D, ddx.getSQLvalueDecimal("select sum(debit) from gldetail where auditno = @a", New With {.a = adj.auditno}))
    End Sub

    <Fact>
    Public Sub StockTake_CountedLossIsPosted()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 6, 2D)

        Dim take As New Stock_Take
        take.Init(ddx)
        take.description = "Count"
        take.forList(ddx, New List(Of Integer) From {item.stockno})
        ' The mobile count (StockTakeCountController) sets counted on the take line.
        Dim q As New melredor.MelreDorQuery(Of Stock_Take_Detail)(ddx)
        q.AddWhere("takeno", take.takeno)
        q.Run()
        Assert.Equal(6D, q.List(0).onhand)
        q.List(0).counted = 4
        ddx.Save(q.List(0))

        take = ddx.Load(Of Stock_Take)(take.takeno)
        take.Details.Load(ddx)
        take.Process()
        Assert.Equal(4D, InStock(ddx, item.stockno, _f.Warehouse1))
        Assert.Equal(4D, ddx.Load(Of Stmaster)(item.stockno).instock)
    End Sub

    <Fact>
    Public Sub SectionedCount_SectionsAddUpIntoTheTake()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim take As New Stock_Take
        take.Init(ddx)
        take.description = "Sections"
        take.forList(ddx, New List(Of Integer) From {item.stockno})

        Dim total As Decimal = 0
        For Each counted In {3D, 5D}
            Dim sec As New Stock_Take_Section With {.takeno = take.takeno, .description = "S" & counted}
            sec._ddx = ddx
            ddx.Save(sec)
            Dim sd = sec.FindOrAddByBarcodeItemCode(ddx, item.barcode)
            sd.counted = counted
            ddx.Save(sd)
            total += Stock_Take_Section.CalculateCountedSumTotal(ddx, sec.sectionno)
        Next
        Assert.Equal(8D, total)
        Assert.Throws(Of melredor.InvalidBizException)(Function() New Stock_Take_Section With {.takeno = take.takeno, ._ddx = ddx}.FindOrAddByBarcodeItemCode(ddx, "NO-SUCH-CODE"))

        take = ddx.Load(Of Stock_Take)(take.takeno)
        take.SetCountFromSectionedCount(ddx, Sub(m) Return)
        Assert.Equal(8D, ddx.getSQLvalueDecimal("select counted from stock_take_detail where takeno = @t", New With {.t = take.takeno}))
    End Sub

    <Fact>
    Public Sub WarehouseTransfer_SendAndReceiveMoveTheStock()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 10, 3D)

        Dim wto As New Stock_Wh_Transfer_Order
        wto.Init(ddx)
        wto.sending_warehouseno = _f.Warehouse1
        wto.receiving_warehouseno = _f.Warehouse2
        wto.OmitTransitOK = True
        wto.transit_warehouseno = Nothing
        wto.findOrAddLine(item.stockno).quantity_sent = 4
        Assert.Throws(Of melredor.InvalidBizException)(Sub() wto.Receive(ddx))
        wto.Send(ddx)
        Assert.Equal(6D, InStock(ddx, item.stockno, _f.Warehouse1))
        wto.Receive(ddx)

        Assert.True(wto.is_received)
        Assert.Equal(4D, InStock(ddx, item.stockno, _f.Warehouse2))
        Assert.Equal(10D, InStock(ddx, item.stockno))
        Dim item2 = ddx.Load(Of Stmaster)(item.stockno)
        Assert.Equal(4D, item2.getWarehouseLevel(_f.Warehouse2).quantity_on_hand)
    End Sub

    <Fact>
    Public Sub AddToPendingPurchaseOrder_AddsToTheLineAndCountsOnOrderOnceOrdered()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        ' As PurchaseOrderAddToController: a new unplaced order for the item's supplier.
        ddx.BeginSave()
        Dim order As New St_Order
        order.Init(ddx)
        order.supplierno = item.supplierno
        order.findOrAddLine(item.stockno, Nothing).quantity += 2
        order.findOrAddLine(item.stockno, Nothing).quantity += 3
        ddx.Save(order)
        order.Details.Save(ddx)
        ddx.EndSave()

        Assert.Equal(1, order.Details.Count)
        Assert.Equal(5D, ddx.getSQLvalueDecimal("select sum(quantity) from st_order_detail where orderno = @o", New With {.o = order.orderno}))
        order.warehouseno = _f.Warehouse1
        order.Process(ddx)
        Assert.Equal(5D, ddx.Load(Of Stmaster)(item.stockno).onorder)
    End Sub

    <Fact>
    Public Sub PurchaseOrderFromSalesOrder_OrdersTheShortfallInTheBuyingUnit()
        ' 2 boxes of 6 sold with none in stock: 12 of the buying unit "Each" are ordered.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim box As New Stock_Unit_Price
        box.Init(ddx)
        box.unit_name = "Box"
        box.unit_quantity = 6
        box.setStock(item)
        ddx.Save(box)
        Dim so As New melredor.Quote.Qu_Sales_Order
        so.Init(ddx)
        so.addLine(item.stockno, box.priceno).quantity = 2

        Dim order As New St_Order
        order.InitFrom(ddx, so, item.supplierno)
        Assert.Equal(12D, Assert.Single(order.Details).quantity)
    End Sub

    <Fact>
    Public Sub ReturnToSupplier_TakesStockOutAndDebitsTheSupplier()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim grv = _f.Receive(ddx, item, 5, 10D)

        Dim rts As New St_Return_To_Supplier
        rts.InitFromGRV(ddx, grv.grvno)
        rts.Details(0).quantity = 2
        ddx.BeginSave()
        ddx.Save(rts)
        rts.Details.Save(ddx)
        ddx.EndSave()
        rts.Process()

        Assert.Equal(3D, InStock(ddx, item.stockno, _f.Warehouse1))
        Assert.Equal(23D, ddx.getSQLvalueDecimal("select sum(debit) from crdetail where module = 'RTS' and docrefno = @r", New With {.r = rts.rtsno}))
        Assert.Equal(0D, ddx.getSQLvalueDecimal("select sum(debit) - sum(credit) from gldetail where module = 'RTS' and docrefno = @r", New With {.r = rts.rtsno}))
    End Sub

    <Fact>
    Public Sub ProductionRun_ManufactureMovesComponentValueIntoTheProduct()
        ' Two of a component at 4.00 make one product: making 3 uses 6 components worth 24.00.
        Dim ddx = _f.NewContext
        Dim comp = _f.NewItem(ddx)
        _f.Receive(ddx, comp, 10, 4D)
        Dim bom = _f.NewBom(ddx, comp, 2)

        Dim run As New St_Bom_Production_Run
        run.Init(ddx, bom)
        run.quantity = 3
        If Not run.is_approved Then run.Approve(ddx)
        run.Process(ddx)

        Assert.True(run.is_complete)
        Assert.Equal(4D, InStock(ddx, comp.stockno))
        Assert.Equal(3D, InStock(ddx, bom.stockno.Value))
        Assert.Equal(24D, ddx.getSQLvalueDecimal("select sum(debit) from stdetail where module = 'BOM' and stockno = @s", New With {.s = bom.stockno}))
    End Sub

    <Fact>
    Public Sub Jobcard_AddLine_TotalsFollowTheLines()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim jc As New melredor.Jobcard_.Jobcard
        jc.Init(ddx)
        Dim line = jc.addLine(item.stockno, Nothing)
        line.unitprice_exc = 100
        line.quantity = 2
        Assert.Equal(200D, jc.total_exc)
        Assert.Equal(230D, jc.total_inc)
    End Sub

End Class
