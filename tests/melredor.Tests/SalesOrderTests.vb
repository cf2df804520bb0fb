Imports melredor.GL
Imports Xunit

''' <summary>
''' Jobs that the backend server, the archiver and the integrations call: sales summary, quote
''' conversion and transport, GL summary from the console, record locks.
''' </summary>
Public Class SalesSummaryAndQuoteTests
    Implements IClassFixture(Of SalesWorld)

    Private ReadOnly W As SalesWorld

    Public Sub New(world As SalesWorld)
        W = world
        ' Invoice posting opens its own contexts through the started application.
        melredor.Main.StartUp(W.App)
    End Sub

    Private Function NewQuote(ddx As MelreDorContext, code As String) As melredor.Quote.Quote
        Dim c = W.NewCustomer(ddx, "Quote Customer " & code)
        c.aktief = True
        c.creditlimit = 1000
        ddx.Save(c)
        Dim st = W.NewStockItem(ddx, code, 115)
        Dim q As New melredor.Quote.Quote
        q.Init(ddx)
        q.setCust(c)
        Dim l = q.addLine(st.stockno, Nothing)
        l.unitprice_exc = 100
        l.quantity = 2
        q.Calc()
        ddx.Save(q)
        q.Details.Save(ddx)
        Return q
    End Function

    <Fact>
    Public Sub InvoiceSummary_ResetAndPendingRunsSumTheInvoicePerDayAndItem()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "SUMM1", 115)
        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        Dim line = inv.addLine(st.stockno, Nothing)
        line.unitprice_inc = 115
        line.quantity = 3
        inv.Calc()
        inv.amount_cash = inv.due
        inv.Calc()
        inv.Process(ddx)

        ' The sale's own stock recalculation may already have summarised it: start again from none.
        Dim turnover = Function() ddx.getSQLvalueDecimal("select sum(turnover) from inv_summary_day where stockno=@s", New With {.s = st.stockno})
        ddx.runSQL("delete from inv_summary_day where stockno=@s", New With {.s = st.stockno})
        Call New Invoice.InvoiceSummary(True, False).Run(ddx)
        Assert.Equal(300D, turnover())

        ddx.runSQL("delete from inv_summary_day where stockno=@s", New With {.s = st.stockno})
        ddx.runSQL("update inv_invoice set note = 'edited' where invoiceno=@i", New With {.i = inv.invoiceno})
        Assert.True(Invoice.InvoiceSummary.PendingCount(ddx) > 0)
        Call New Invoice.InvoiceSummary(False, False).Run(ddx)
        Assert.Equal(0, Invoice.InvoiceSummary.PendingCount(ddx))
        Assert.Equal(300D, turnover())
        Assert.Equal(3D, ddx.getSQLvalueDecimal("select sum(quantity) from inv_summary_day where stockno=@s", New With {.s = st.stockno}))
    End Sub

    <Fact>
    Public Sub QuoteAndSalesOrder_PricedFromTheItem_TotalItsPrice()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Priced Customer")
        Dim st = W.NewStockItem(ddx, "PRICED1", 115)
        Dim u = st.getPriceUnits(False)(0)
        u.pricetype = "F" : u.pr10_inc = 115
        ddx.Save(u)
        Dim q As New melredor.Quote.Quote
        q.Init(ddx)
        q.setCust(c)
        q.addLine(st.stockno, Nothing).quantity = 2
        q.Calc()
        Dim so As New melredor.Quote.Qu_Sales_Order
        so.Init(ddx)
        so.customerno = c.custno
        so.addLine(st.stockno, Nothing).quantity = 2
        so.Calc()
        Assert.Equal({200D, 230D, 200D, 230D}, {q.total_exc, q.total_inc, so.total_exc, so.total_inc})
    End Sub

    <Fact>
    Public Sub Quote_ConvertToInvoice_PostsTheWonLinesOnce()
        Dim ddx = W.NewContext
        Dim q = NewQuote(ddx, "QINV1")
        Dim inv = q.CompleteByConvertToInvoice(ddx)
        Assert.True(inv.auditno > 0)
        Assert.Equal(230D, inv.totalinc)
        Assert.Equal(q.quoteno, inv.Details(0).quoteno)
        Assert.Equal(230D, W.GLNet(ddx, inv.auditno, W.AccDebtors))
        Assert.Equal(-200D, W.GLNet(ddx, inv.auditno, W.AccSales))
        Assert.Throws(Of InvalidBizException)(Function() q.CompleteByConvertToInvoice(ddx))
    End Sub

    <Fact>
    Public Sub Quote_ExportSIE_ImportsAsANewQuoteOfTheSameCustomerAndLines()
        Dim ddx = W.NewContext
        Dim q = NewQuote(ddx, "QSIE1")
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath, "sie_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Try
            Dim fn = q.ExportSIE(folder)
            Dim q2 = melredor.Quote.Quote.NewFromImportSIE(W.NewContext, fn)
            Assert.Equal(0, q2.quoteno)
            Assert.Equal(q.custno, q2.custno)
            Assert.Equal(q.Details(0).stockno, q2.Details(0).stockno)
            Assert.Equal(2D, q2.Details(0).quantity)
            Assert.EndsWith("From: " & IO.Path.GetFileName(fn), q2.nota)
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub GLSummary_RunInConsole_SummarisesThePendingDates()
        Dim ddx = W.NewContext
        Dim aj As New Gl_Adjustmentjournal
        aj.Init(ddx)
        For Each x In {(W.AccSalary, 40D, 0D), (W.AccBank, 0D, 40D)}
            Dim l = aj.addLine()
            l.glaccno = x.Item1
            l.vattypeno = W.VatNone
            If x.Item2 <> 0 Then l.debit = x.Item2
            If x.Item3 <> 0 Then l.credit = x.Item3
            l.description = "console"
        Next
        aj.Process(ddx)
        Assert.True(GLSummary.HasPending(ddx))

        GLSummary.RunInConsole(ddx)
        Assert.False(GLSummary.HasPending(ddx))
        Dim detail = ddx.getSQLvalueDecimal("select sum(debit-credit) from gldetail where accountno=@a", New With {.a = W.AccSalary})
        Assert.Equal(detail, ddx.getSQLvalueDecimal("select sum(debit-credit) from gl_summary_month where accountno=@a", New With {.a = W.AccSalary}))
    End Sub

    <Fact>
    Public Sub RecordLock_SecondHolderSeesTheFirstUntilReleased()
        W.NewContext.runSQL("update or insert into c_computerclients (machineno, computername) values (@m, 'test') matching (machineno)", New With {.m = W.App.machineno})
        Dim mine = App.Core_Lock.AcquireFormLock(W.NewContext, "Quote", 77)
        Assert.True(mine.IsMine)
        Dim other = App.Core_Lock.AcquireFormLock(W.NewContext, "Quote", 77)
        Assert.False(other.IsMine)
        Assert.Equal(mine.core_lockno, other.core_lockno)
        App.Core_Lock.ReleaseLock(W.NewContext, "Quote", 77)
        Assert.True(App.Core_Lock.AcquireFormLock(W.NewContext, "Quote", 77).IsMine)
    End Sub
End Class

''' <summary>
''' Quote to sales order, allocation and packing, on the stock test database (two warehouses and
''' goods receiving).
''' </summary>
Public Class SalesOrderPackingTests
    Implements IClassFixture(Of StockDatabase)

    Private ReadOnly _f As StockDatabase

    Public Sub New(f As StockDatabase)
        _f = f
    End Sub

    <Fact>
    Public Sub SalesOrder_FromQuote_AllocatesAndPacksIntoThePackingWarehouse()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 10, 5D)

        Dim q As New melredor.Quote.Quote
        q.Init(ddx)
        q.quotepaytype = "C"
        q.addLine(item.stockno, Nothing).quantity = 3
        q.Calc()
        ddx.Save(q)
        q.Details.Save(ddx)

        Dim so As New melredor.Quote.Qu_Sales_Order
        so.InitFromQuote(ddx, q)
        Assert.True(q.completed)
        Assert.Equal(3D, so.Details(0).quantity)
        Assert.True(so.isValid, so.Error)
        ddx.Save(so)
        so.Details.Save(ddx)

        Assert.True(so.AutoAllocate)
        Assert.Equal(3D, so.Details(0).quantity_allocated)

        _f.App.siConfig.setConfig("salesorder.packing.warehouse", CStr(_f.Warehouse2))
        so.Details(0).quantity_packed = 3
        so.ProcessPacking(ddx)
        Assert.Equal(7D, melredor.Stock.StMasterStatic.Calculate_StockOnHand(ddx, item.stockno, _f.Warehouse1))
        Assert.Equal(3D, melredor.Stock.StMasterStatic.Calculate_StockOnHand(ddx, item.stockno, _f.Warehouse2))
    End Sub

    <Fact>
    Public Sub SalesOrder_PackedIntoItsOwnPackingWarehouse_NotTheSettingsOne()
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        _f.Receive(ddx, item, 10, 5D)
        Dim q As New melredor.Quote.Quote
        q.Init(ddx)
        q.quotepaytype = "C"
        q.addLine(item.stockno, Nothing).quantity = 3
        q.Calc()
        ddx.Save(q)
        q.Details.Save(ddx)
        Dim so As New melredor.Quote.Qu_Sales_Order
        so.InitFromQuote(ddx, q)
        so.packing_warehouseno = _f.Warehouse2
        ddx.Save(so)
        so.Details.Save(ddx)
        Assert.True(so.AutoAllocate)

        _f.App.siConfig.setConfig("salesorder.packing.warehouse", CStr(_f.Warehouse1))
        so.Details(0).quantity_packed = 3
        so.ProcessPacking(ddx)
        Assert.Equal(_f.Warehouse2, ddx.Load(Of melredor.Quote.Qu_Sales_Order)(so.salesorderno).packing_warehouseno)
        Assert.Equal(7D, melredor.Stock.StMasterStatic.Calculate_StockOnHand(ddx, item.stockno, _f.Warehouse1))
        Assert.Equal(3D, melredor.Stock.StMasterStatic.Calculate_StockOnHand(ddx, item.stockno, _f.Warehouse2))
    End Sub

    <Fact>
    Public Sub PackingCheck_ItemPackedFromTwoWarehousesMatchingOnHand_MovesNothing()
        ' Packed 2 from warehouse 1 and 3 from warehouse 2 into a packing warehouse holding the
        ' item's 5 on hand.
        Dim ddx = _f.NewContext
        Dim item = _f.NewItem(ddx)
        Dim packing As New melredor.Stock.Stock_Warehouse With {.name = "Packing", .branchno = ddx.getSQLvalueInt("select min(branchno) from c_branches")}
        ddx.Save(packing)
        ddx.runSQL("update stmaster set instock = 5 where stockno = @stockno", New With {item.stockno})
        ddx.runSQL("insert into stock_warehouse_level (stockno, warehouseno, quantity_on_hand) values (@stockno, @warehouseno, 5)", New With {item.stockno, packing.warehouseno})
        ddx.runSQL("insert into qu_sales_order (salesorderno, is_cancelled, is_complete, packing_warehouseno) values (9201, 0, 0, @warehouseno)", New With {packing.warehouseno})
        For Each l In {New With {.n = 9201, .wh = _f.Warehouse1, .qty = 2}, New With {.n = 9202, .wh = _f.Warehouse2, .qty = 3}}
            ddx.runSQL("insert into qu_sales_order_detail (salesorderdetailno, salesorderno, stockno, quantity, quantity_packed, sending_warehouseno) values (@n, 9201, @stockno, @qty, @qty, @wh)", New With {l.n, item.stockno, l.qty, l.wh})
        Next

        Dim som As New melredor.Quote.SalesOrderMaintenance
        som.Run(ddx)
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from stock_wh_transfer_order_detail where stockno = @stockno", New With {item.stockno}))
    End Sub

    <Fact>
    Public Sub PackingIssues_All_RunsTheGivenSqlThatEndsInCommentLines()
        Assert.Empty(melredor.Queries.salesorder_packing_issues_qry.All(_f.NewContext))
    End Sub

    <Fact>
    Public Sub PackingIssues_Count_RunsAndMatchesTheList()
        Assert.Equal(0L, New melredor.Queries.salesorder_packing_issues_qry(_f.NewContext).Count())
    End Sub

    <Fact>
    Public Sub SalesOrderLookup_OrderWithTwoLinesWithinTheLimitIsNotOverCreditLimit()
        Dim ddx = _f.NewContext
        ddx.runSQL("insert into dbmaster (custno, dbcode, name, creditlimit) values (9101, 'CL9101', 'Limit Customer', 1000)")
        ddx.runSQL("insert into qu_sales_order (salesorderno, customerno, total_inc, deposit_amount_paid, is_cancelled, is_complete) values (9101, 9101, 600, 0, 0, 0)")
        For Each n In {9101, 9102}
            ddx.runSQL("insert into qu_sales_order_detail (salesorderdetailno, salesorderno, quantity, quantity_cancelled, quantity_invoiced, linetotal_inc) values (@n, 9101, 1, 0, 0, 300)", New With {n})
        Next
        Dim q As New melredor.Queries.sales_order_lookup_qry(ddx)
        q.AddWhere("salesorderno", 9101)
        q.Run()
        Assert.False(q.List(0).over_creditlimit)
    End Sub
End Class
