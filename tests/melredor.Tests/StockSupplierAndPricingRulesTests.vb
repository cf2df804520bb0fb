Imports melredor.Stock
Imports melredor.Supplier
Imports Xunit

''' <summary>
''' Stock and supplier jobs (purchase order approval, currency revaluation,
''' bills of materials, serials, valuation, supplier ledger, pricing, forecasting) and the
''' rules behind them, on the StockDatabase fixture.
''' </summary>
Public Class StockSupplierAndPricingRulesTests
    Implements IClassFixture(Of StockDatabase)

    Private ReadOnly _f As StockDatabase
    Private Shared _n As Integer

    Public Sub New(f As StockDatabase)
        _f = f
    End Sub

    Private Function NewSupplier(ddx As melredor.MelreDorContext, Optional lead As Integer = 0) As Crmaster
        _n += 1
        Dim sup As New Crmaster
        sup.Init(ddx)
        sup.nametrading = "More " & _n
        sup.crcode = "MORE" & _n
        sup.lead_time_days = lead
        sup.allocation_type = SupplierAllocationModes.Status
        ddx.BeginSave()
        ddx.Save(sup)
        ddx.EndSave()
        Return sup
    End Function

    ''' <summary>
    ''' Posts a goods received voucher of qty at price excl (15% VAT) from the supplier.
    ''' </summary>
    Private Function Receive(ddx As melredor.MelreDorContext, supplierno As Integer, item As Stmaster, qty As Decimal, price As Decimal) As St_Goods_Receiving
        Dim grv As New St_Goods_Receiving
        grv.Init(ddx)
        grv.supplierno = supplierno
        grv.supplier_docno = "M" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim line = grv.addLine(item.stockno, Nothing)
        line.quantity_arrived = qty
        line.unit_price_exc = price
        line.Calc()
        grv.Calc()
        grv.Process(ddx)
        Return grv
    End Function

    Private Function NewOrder(ddx As melredor.MelreDorContext, sup As Crmaster, item As Stmaster, qty As Decimal, price As Decimal) As St_Order
        Dim po As New St_Order
        po.Init(ddx)
        po.supplierno = sup.creditorno
        po.warehouseno = _f.Warehouse1
        Dim l = po.addLine(item.stockno, Nothing)
        l.quantity = qty
        l.unit_price_exc = price
        l.Calc()
        po.Calc()
        Return po
    End Function

    <Fact>
    Public Sub PurchaseOrder_AboveThresholdNeedsApproval_BelowIsApprovedAutomatically()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim sup = NewSupplier(ddx)
        sup.is_po_approval_required = True
        ddx.Save(sup)
        _f.App.siConfig.setConfig("stock.puchaseorder.approval", "True")
        _f.App.siConfig.setConfig("stock.puchaseorder.approval.threshold", "100")

        Dim big = NewOrder(ddx, sup, item, 10, 20D)
        Assert.Equal(230D, big.total_inc)
        Assert.Throws(Of melredor.InvalidBizException)(Sub() big.Process(ddx))
        big.is_approved = True
        big.Process(ddx)
        Assert.True(big.is_ordered)

        Dim small = NewOrder(ddx, sup, item, 1, 20D)
        small.Process(ddx)
        Assert.True(small.is_approved)
        Assert.Equal(11D, ddx.Load(Of Stmaster)(item.stockno).onorder)
    End Sub

    <Fact>
    Public Sub CurrencyRevaluation_RescalesCostOfStockBoughtInTheCurrency()
        ' 5 bought at 100 at rate 10, revalued at rate 12: 500 / 10 * 12 = 600, so 120 each.
        Dim ddx = _f.NewContext
        Dim cur As New melredor.Common.C_Currency With {.description = "Dollar", .iso_currency_code = "USD", .base_roe = 10, .is_active = True}
        ddx.BeginSave()
        ddx.Save(cur)
        ddx.EndSave()
        Dim item = _f.NewItem(ddx)
        item.currencyno = cur.currencyno
        ddx.Save(item)
        _f.Receive(ddx, item, 5, 100D)
        ddx.runSQL("update stdetail set currencyno = @c, valuation_currency_roe = 10 where stockno = @s", New With {.c = cur.currencyno, .s = item.stockno})

        Dim rev As New StockRevalue_Currency(cur.currencyno, 12)
        rev.Run(ddx)
        Assert.NotEqual(0, rev.AuditNo)
        Assert.Equal(120D, ddx.Load(Of Stmaster)(item.stockno).avecopr)
        Assert.Equal(5D, StMasterStatic.Calculate_StockOnHand(ddx, item.stockno, Nothing))
    End Sub

    <Fact>
    Public Sub BillOfMaterials_CostToManufacture_IsComponentCostPerBatchQuantity()
        ' A batch of 4 takes 4 components at 5.00 (20.00), so 2 cost 10.00.
        Dim ddx = _f.NewContext
        Dim comp = _f.NewItem(ddx)
        _f.Receive(ddx, comp, 10, 5D)
        Dim bom = St_Bill_Of_Material.forStockItem(ddx, _f.NewBom(ddx, comp, 4, batch:=4).stockno)
        Assert.Equal(10D, bom.EstimateCostToManufacture(2))
    End Sub

    <Fact>
    Public Sub BillOfMaterials_Shrinkage_FinalQuantityGivesTheRawQuantity()
        ' At 5% shrinkage 10 raw give 9.5 final, so 9.5 final need 10 raw.
        Dim line As New St_Bill_Of_Material_Component
        line.shrinkage_perc = 5
        line.quantity_final = 9.5D
        Assert.Equal(10D, line.quantity_raw)
        line.quantity_raw = 20
        Assert.Equal(19D, line.quantity_final)
    End Sub

    <Fact>
    Public Sub SerialNumber_IsCreatedOnceAndFoundIgnoringCase()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim serial = "SN-" & item.stockno
        Dim sn = St_Serial_Number.ForSerialAndStockNo(ddx, serial, item.stockno)
        Dim again = St_Serial_Number.ForSerialAndStockNo(ddx, serial.ToLower, item.stockno)
        Assert.Equal(sn.__primarykey, again.__primarykey)
        Assert.True(St_Serial_Number.SerialExists(ddx, item.stockno, serial))
        Assert.Equal(item.stockno, St_Serial_Number.FindBySerialNo(ddx, serial.ToLower).stockno)
    End Sub

    <Fact>
    Public Sub StockValuation_ItemValueIsAverageCostTimesOnHand()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 10, 5D)
        _f.Receive(ddx, item, 5, 8D)
        Assert.Equal(90D, StockValuator.StockValue_AvgCostInstockNow_ForItem(ddx, item.stockno))
        Assert.Equal(15D, ddx.Load(Of Stmaster)(item.stockno).Calculated_InStock_Warehouse(ddx, Datum:=Today.AddDays(1)))
    End Sub

    <Fact>
    Public Sub SupplierBalance_AndAgeAnalysis_FollowTheGoodsReceived()
        ' 10 at 5.00 plus 15% VAT owed: 57.50.
        Dim ddx = _f.NewContext
        Dim sup = NewSupplier(ddx)
        Dim item = _f.NewItem(ddx)
        Receive(ddx, sup.creditorno, item, 10, 5D)
        Assert.Equal(57.5D, Crmaster.BalanceAtDate(ddx, sup.creditorno))
        Assert.Equal(57.5D, CrMasterExtended.AgeAnalysis(ddx, sup.creditorno, Today).b_total)
    End Sub

    <Fact>
    Public Sub SupplierJournal_Payment_ClearsTheBalance_AndAllocatesToTheReconciledInvoice()
        Dim ddx = _f.NewContext
        Dim sup = NewSupplier(ddx)
        Dim item = _f.NewItem(ddx)
        Dim grv = Receive(ddx, sup.creditorno, item, 10, 5D)
        Dim bank As New melredor.GL.Glaccount With {.description = "Bank " & sup.crcode, .allowpost = True}
        ddx.Save(bank)

        Dim j As New Cr_Journal
        j.Init(ddx)
        j.jtype = "P"
        Dim l = j.addLine()
        l.supplierno = sup.creditorno
        l.glaccno = bank.accountno
        l.vattypeno = ddx.getSQLvalueInt("select vatno from c_vattable where identification = 'N'")
        l.debit = 57.5D
        j.Process(ddx)

        Assert.True(j.completed)
        Assert.Equal(0D, Crmaster.BalanceAtDate(ddx, sup.creditorno))
        Assert.Equal(0D, ddx.getSQLvalueDecimal("select sum(debit) - sum(credit) from gldetail where auditno = @a", New With {.a = j.auditno}))

        ddx.runSQL("update crdetail set crrekonno = @r where creditorno = @s", New With {.r = Crrecondescriptions.Reconciled, .s = sup.creditorno})
        ddx.Load(Of Crmaster)(sup.creditorno).AutoAllocate(ddx, Today)
        Assert.Equal(57.5D, ddx.getSQLvalueDecimal("select allocation from crdetail where module = 'GRV' and docrefno = @g", New With {.g = grv.grvno}))
    End Sub

    <Fact>
    Public Sub SupplierJournal_VatOnlyDebit_PostsAPositiveVatAmount()
        ' A debit of 15 that is all VAT leaves no account line; the VAT line carries +15, as the
        ' account line of a debit would.
        Dim ddx = _f.NewContext
        Dim sup = NewSupplier(ddx)
        Dim acc As New melredor.GL.Glaccount With {.description = "VAT Adj " & sup.crcode, .allowpost = True}
        ddx.Save(acc)

        Dim j As New Cr_Journal
        j.Init(ddx)
        Dim l = j.addLine()
        l.supplierno = sup.creditorno
        l.glaccno = acc.accountno
        l.vattypeno = ddx.getSQLvalueInt("select vatno from c_vattable where identification = 'I'")
        l.debit = 15D
        l.vatamount = 15D
        j.Process(ddx)

        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from gldetail where auditno = @a and accountno = @g", New With {.a = j.auditno, .g = acc.accountno}))
        Assert.Equal(15D, ddx.getSQLvalueDecimal("select vatamount from gldetail where auditno = @a and vatno is not null", New With {.a = j.auditno}))
    End Sub

    <Fact>
    Public Sub UnitPrice_MarkupOnAverageCost_SetsThePrice()
        ' Cost 80 with markup 25 gives 100 excl.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 2, 80D)
        item = ddx.Load(Of Stmaster)(item.stockno)
        item.pricing_method = "A "
        item.use_group_pricing = False
        ddx.Save(item)
        Dim unit = item.Main_Unit
        unit.pricetype = "M"
        unit.markup10 = 25
        unit.UpdatePrices()
        Assert.Equal(100D, unit.pr10_exc)
        Assert.Equal(115D, unit.pr10_inc)
    End Sub

    <Fact>
    Public Sub UnitPrice_MarkupWithFixedSurcharge_AddsTheSurchargeOnce()
        ' Cost 80 with markup 25 is 115 incl, plus a surcharge of 11.50 incl: 126.50 incl, 110 excl.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 2, 80D)
        item = ddx.Load(Of Stmaster)(item.stockno)
        item.pricing_method = "A "
        item.use_group_pricing = False
        ddx.Save(item)
        Dim unit = item.Main_Unit
        unit.pricetype = "M"
        unit.markup10 = 25
        unit.fixed_surcharge_incl = 11.5D
        unit.UpdatePrices()
        Assert.Equal(126.5D, unit.pr10_inc)
        Assert.Equal(110D, unit.pr10_exc)
    End Sub

    <Fact>
    Public Sub SellingPrice_ActiveSpecial_IsADiscountOrThePrice()
        ' pr10_exc 100 with an active special of 80: a price of 80, or (as discount) 100 less 20%.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim unit = item.Main_Unit
        unit.pricetype = "F"
        unit.pr10_exc = 100
        unit.special_exc = 80
        unit.special_begin = Today
        unit.special_end = Today
        Assert.Equal(0D, item.getLineDiscount(unit, 1, Nothing, Nothing))
        Assert.Equal(80D, item.getPrice_Exc(unit, Nothing, Nothing))
        _f.App.siConfig.setConfig("stock.pricing.special.asdiscountperc", "True")
        Try
            Assert.Equal(20D, item.getLineDiscount(unit, 1, Nothing, Nothing))
            Assert.Equal(100D, item.getPrice_Exc(unit, Nothing, Nothing))
        Finally
            _f.App.siConfig.setConfig("stock.pricing.special.asdiscountperc", "False")
        End Try
    End Sub

    <Fact>
    Public Sub SuggestedOrderQuantity_StaticAndRegression()
        ' Static: level 20 with -3 on hand, 5 on order, 2 confirmed, manual 10 gives 30.
        ' Regression: 40 forecast + 5 confirmed - 10 on hand - 8 on order gives 27; minorder 50 wins.
        Dim s As New Stmaster With {.reorderlevel = 20, .instock = -3, .onorder = 5, .confirmed_demand = 2, .reorderqtymanual = 10}
        Assert.Equal(30D, SuggestedOrderQuantity.CalcStatic(s))
        Dim r As New Stmaster With {.prediction_next_month_sales = 40, .instock = 10, .onorder = 8, .confirmed_demand = 5}
        Assert.Equal(27D, SuggestedOrderQuantity.CalcRegression(r))
        r.minorder = 50
        Assert.Equal(50D, SuggestedOrderQuantity.CalcRegression(r))
        Assert.Equal(40D, SuggestedOrderQuantity.AdjustForDays(20, 60))
        r.serviceitem = True
        Assert.Equal(0D, SuggestedOrderQuantity.CalcRegression(r))
    End Sub

    <Fact>
    Public Sub Forecast_MinMaxLevelsAndShortage()
        ' 61 a month is 2 a day: max covers at least 30.5 days (61), or the lead time of 45 (90);
        ' min covers the lead time (10 days: 20; 45 days: 90) with the group's safety of 0.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        item.supplierno = NewSupplier(ddx, 10).creditorno
        Assert.Equal(61D, item.Calculate_SuggestedMaxLevel(ddx, 61))
        Assert.Equal(20D, item.Calculate_SuggestedMinLevel(ddx, 61))
        item.supplierno = NewSupplier(ddx, 45).creditorno
        Assert.Equal(90D, item.Calculate_SuggestedMaxLevel(ddx, 61))
        ' Shortage = demand - stock - on order: 10, 4, 3 gives 3.
        item.confirmed_demand = 10
        item.instock = 4
        item.onorder = 3
        Assert.Equal(3D, item.Calculated_Shortage(ddx))
    End Sub

    <Fact>
    Public Sub SupplierPaymentRun_PaysTheSelectedInvoiceAndMarksItPaid()
        Dim ddx = _f.NewContext
        Dim sup = NewSupplier(ddx)
        Dim item = _f.NewItem(ddx)
        Receive(ddx, sup.creditorno, item, 10, 5D)
        For Each k In {"gl.acc.bank", "gl.acc.supplierdiscount"}
            Dim acc As New melredor.GL.Glaccount With {.description = k, .allowpost = True}
            ddx.Save(acc)
            _f.App.siConfig.setConfig(k, CStr(acc.accountno))
        Next

        Dim run As New SupplierInvoicePayment With {.supplierno = sup.creditorno}
        run.Init(ddx)
        run.LoadDetails(ddx)
        Dim inv = Assert.Single(run.Details)
        inv.Selected = True
        inv.payment_amount = 57.5D
        run.Process(ddx)

        Assert.Equal(0D, Crmaster.BalanceAtDate(ddx, sup.creditorno))
        Assert.Equal(57.5D, ddx.getSQLvalueDecimal("select allocation from crdetail where detailno = @d", New With {.d = inv.detailno}))
    End Sub

    <Fact>
    Public Sub SupplierPaymentCapture_TheCapturedInvoiceLoadsIntoANewRun()
        Dim ddx = _f.NewContext
        Dim sup = NewSupplier(ddx)
        Dim item = _f.NewItem(ddx)
        Receive(ddx, sup.creditorno, item, 10, 5D)
        For Each k In {"gl.acc.bank", "gl.acc.supplierdiscount"}
            Dim acc As New melredor.GL.Glaccount With {.description = k, .allowpost = True}
            ddx.Save(acc)
            _f.App.siConfig.setConfig(k, CStr(acc.accountno))
        Next
        Dim run As New SupplierInvoicePayment With {.supplierno = sup.creditorno}
        run.Init(ddx)
        run.LoadDetails(ddx)
        Dim inv = Assert.Single(run.Details)
        inv.Selected = True
        inv.payment_amount = 57.5D
        Dim recon = run.Capture(ddx).CapturedRecon

        Dim captured As New SupplierInvoicePayment With {.supplierno = sup.creditorno}
        captured.LoadDetailsForCaptured(ddx, recon.cr_reconno)
        Assert.Equal(inv.detailno, Assert.Single(captured.Details).detailno)
    End Sub

    <Fact>
    Public Sub ScaleBarcode_ItemCodeAndPrice_GiveTheQuantity()
        ' "2012340012508": code 1234, price 12.50; at 25.00 a unit that is 0.5.
        Dim ddx = _f.NewContext
        Assert.False(Stmaster.isScaleBarcode("3012340012508"))
        Dim sb = Stmaster.ScaleBarcodeParse(ddx, "2012340012508").Value
        Assert.Equal("1234", sb.barcode)
        Assert.Equal(12.5D, sb.price)
        Dim item = _f.NewItem(ddx)
        item.Main_Unit.pr10_inc = 25
        Assert.Equal(0.5D, sb.CalculateQuantity(item))
    End Sub

    <Fact>
    Public Sub StockAdjustment_RefusesServiceItems()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        item.serviceitem = True
        ddx.Save(item)
        Dim adj As New St_Adjustment
        adj.Init(ddx)
        Assert.Throws(Of melredor.InvalidBizException)(Function() adj.addLine(item.stockno, Nothing))
    End Sub

    <Fact>
    Public Sub SupplierStatementBalanceEffect_OnlyCreditNotesNotDueAdd()
        Assert.Equal(1, Crrecondescriptions.SupplierStatementBalanceEffect(Crrecondescriptions.Plus_credit_note_not_due_now))
        Assert.Equal(0, Crrecondescriptions.SupplierStatementBalanceEffect(Crrecondescriptions.Reconciled))
        Assert.Equal(-1, Crrecondescriptions.SupplierStatementBalanceEffect(Crrecondescriptions.DoNotPayRts))
    End Sub

    <Fact>
    Public Sub GoodsReceiving_DiscountIsSpreadByLineValue()
        ' 50 discount over lines of 200 and 800: 10 and 40.
        Dim ddx = _f.NewContext
        Dim grv As New St_Goods_Receiving
        grv.Init(ddx)
        grv.supplierno = _f.SupplierNo
        For Each qty In {2D, 8D}
            Dim line = grv.addLine(_f.NewItem(ddx).stockno, Nothing)
            line.quantity_arrived = qty
            line.unit_price_exc = 100
            line.Calc()
        Next
        grv.discount_amount = 50
        grv.DistributeDiscount()
        Assert.Equal(10D, grv.Details(0).discount_amount)
        Assert.Equal(40D, grv.Details(1).discount_amount)
    End Sub

    <Fact>
    Public Sub GoodsReceivingCost_ConvertsAtTheRate_AndKeepsTheEnteredAmount()
        ' 10 at rate 0.5 is 5; 100 entered at rate 15 stays 100, which is 6.67 in the currency.
        Dim ddx = _f.NewContext
        Dim cost As New St_Goods_Receiving_Cost
        cost.Init(ddx)
        cost.currency_rate_of_exchange = 0.5D
        cost.currency_amount_exc = 10
        Assert.Equal(5D, cost.amount_exc)
        cost.currency_rate_of_exchange = 15
        cost.amount_exc = 100
        Assert.Equal(100D, cost.amount_exc)
        Assert.Equal(6.67D, cost.currency_amount_exc)
    End Sub

    <Fact>
    Public Sub CostForPrice_ListPricePlusOverhead()
        ' List cost 60 with 10% overhead: 66.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        item.supplistprice = 60
        item.supplier_overhead_percent = 10
        item.pricing_method = "L "
        Assert.Equal(66D, item.CostForPrice())
    End Sub

    <Fact>
    Public Sub StockMerge_MovesTheOldItemsMovementsAndDeletesIt()
        Dim ddx = _f.NewContext
        Dim keep = _f.NewItem(ddx)
        Dim old = _f.NewItem(ddx)
        _f.Receive(ddx, old, 3, 10)
        Dim merge As New StockItemMerge(keep)
        merge.Merge(ddx, old.stockno)
        Assert.Equal(0, ddx.getSQLvalueInt("SELECT COUNT(*) FROM stmaster WHERE stockno = @s", New With {.s = old.stockno}))
        Assert.Equal(3D, CDec(ddx.getSQLvalue("SELECT SUM(qty) FROM stdetail WHERE stockno = @s", New With {.s = keep.stockno})))
    End Sub

End Class
