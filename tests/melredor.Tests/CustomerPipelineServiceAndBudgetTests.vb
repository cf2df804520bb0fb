Imports melredor.Customer
Imports melredor.GL
Imports melredor.Invoice
Imports Xunit

''' <summary>
''' Customer, invoice and GL jobs: sales pipeline and leads,
''' discount per stock group, service items, goods collected later, invoice file export, the
''' maintenance sweeps, the budget and the quarter and year views of the 12-period reports.
''' </summary>
Public Class CustomerPipelineServiceAndBudgetTests
    Implements IClassFixture(Of SalesWorld)

    Private ReadOnly W As SalesWorld

    Public Sub New(world As SalesWorld)
        W = world
        ' Invoice posting opens its own contexts through the started application.
        melredor.Main.StartUp(W.App)
    End Sub

    ''' <summary>A processed cash invoice with one line per (stock item, quantity), at 115 incl.</summary>
    Private Function CashInvoice(ddx As MelreDorContext, ParamArray lines As (st As melredor.Stock.Stmaster, qty As Decimal)()) As Inv_Invoice
        Dim inv As New Inv_Invoice
        inv.Init(ddx)
        For Each x In lines
            Dim l = inv.addLine(x.st.stockno, Nothing)
            l.unitprice_inc = 115
            l.quantity = x.qty
        Next
        inv.Calc()
        inv.amount_cash = inv.due
        inv.Calc()
        inv.Process(ddx)
        Return inv
    End Function

    Private Sub PostAJ(ddx As MelreDorContext, datum As Date, dr As Integer, cr As Integer, amount As Decimal)
        Dim aj As New Gl_Adjustmentjournal
        aj.Init(ddx)
        For Each x In {(dr, amount, 0D), (cr, 0D, amount)}
            Dim l = aj.addLine()
            l.glaccno = x.Item1
            l.vattypeno = W.VatNone
            l.gldate = datum
            If x.Item2 <> 0 Then l.debit = x.Item2
            If x.Item3 <> 0 Then l.credit = x.Item3
            l.description = "aj"
        Next
        aj.Process(ddx)
    End Sub

    <Fact>
    Public Sub SalesPipeline_StagesNameTheirPath_CustomerTakesTheLatestStagedConversation()
        Dim ddx = W.NewContext
        Dim lead = Dbsalespipeline.forName(ddx, "Lead")
        Dim qualified = Dbsalespipeline.forName(ddx, "Qualified", lead.pipelineno)
        Assert.Equal(qualified.pipelineno, Dbsalespipeline.forName(ddx, "qualified", lead.pipelineno).pipelineno)
        Assert.Equal("Lead>Qualified", W.NewContext.Load(Of Dbsalespipeline)(qualified.pipelineno).display_text)
        Assert.Equal(Dbleadstatus.forName(ddx, "Hot").leadstatusno, Dbleadstatus.forName(ddx, "HOT").leadstatusno)

        Dim c = W.NewCustomer(ddx, "Pipeline Customer")
        For Each x In {(-5, CType(lead.pipelineno, Integer?)), (-2, CType(qualified.pipelineno, Integer?)), (-1, CType(Nothing, Integer?))}
            Dim conv As New Dbconversations
            conv.Init(ddx)
            conv.setCust(c)
            conv.conversationdate = Date.Today.AddDays(x.Item1)
            conv.pipeline_stageno = x.Item2
            conv.time_begin = New TimeSpan(9, 0, 0)
            conv.time_end = New TimeSpan(9, 10, 30)
            Assert.True(conv.isValid())
            ddx.Save(conv)
        Next
        Dim cust = ddx.Load(Of Dbmaster)(c.custno)
        cust.UpdatePipeline()
        Assert.Equal(11, cust.Conversations.First.duration_minutes)
        Assert.Equal(CType(qualified.pipelineno, Integer?), cust.pipelineno)
    End Sub

    <Fact>
    Public Sub LineDiscount_CustomersStockGroupDiscount_CappedAtTheGroupMaximum()
        Dim ddx = W.NewContext
        Dim grp As New melredor.Stock.Stgroups With {.description = "Discounted", .accountno_sales = W.AccSales, .accountno_cos = W.AccCos, .accountno_stock = W.AccStock, .maximum_line_discount = 8}
        ddx.Save(grp)
        Dim st = W.NewStockItem(ddx, "DISCGRP1", 115)
        st.groupno = grp.groupno
        ddx.Save(st)
        Dim c = W.NewCustomer(ddx, "Group Discount Customer")
        ddx.Save(New Db_Discount_Perstockgroup With {.customerno = c.custno, .stockgroupno = grp.groupno, .discount_perc = 12})
        Assert.Equal(12D, Db_Discount_Perstockgroup.FindByCustno(ddx, c.custno, grp.groupno).discount_perc)

        st = ddx.Load(Of melredor.Stock.Stmaster)(st.stockno)
        Dim unit = st.Main_Unit
        Assert.Equal(8D, st.getLineDiscount(unit, 1, c, Nothing))
        Assert.Equal(0D, st.getLineDiscount(unit, 1, W.NewCustomer(ddx, "No Discount Customer"), Nothing))
    End Sub

    <Fact>
    Public Sub ServiceItem_CodeIsUniqueAndRequiredFieldsUseTheirLabel_StatsFromTheLinkedStock()
        Dim ddx = W.NewContext
        Dim cfg = W.App.siConfig
        cfg.setConfig("dbserviceitem.registration.required", "True")
        cfg.setConfig("dbserviceitem.itemcode.unique", "True")
        cfg.setConfig("dbserviceitem.label.registration", "Rego")
        Dim c = W.NewCustomer(ddx, "Fleet Owner")
        Dim truck As New Db_Serviceitems
        truck.Init(ddx, c)
        truck.itemcode = "TRUCK1"
        truck.description = "Truck"
        Assert.False(truck.isValid())
        Assert.Equal("Rego Required", truck.Error)
        truck.regno = "CA 123"
        Assert.True(truck.isValid())
        ddx.Save(truck)
        Dim other As New Db_Serviceitems
        other.Init(ddx, c)
        other.itemcode = "truck1"
        other.regno = "CA 456"
        Assert.False(other.isValid())

        ' Bought through two receipts of 600 and 400, sold once for 100 excl.
        Dim st = W.NewStockItem(ddx, "TRUCKSTOCK", 115)
        For Each cost In {600D, 400D}
            ddx.runSQL("INSERT INTO STDETAIL (detailno, stockno, qty, costprice, module, stdate) VALUES (0, @s, 1, @c, 'GRV', @d)", New With {.s = st.stockno, .c = cost, .d = Date.Today})
        Next
        CashInvoice(ddx, (st, 1D))
        truck.stockno = st.stockno
        truck.UpdateStockStats(ddx)
        Assert.Equal(1000D, truck.buyprice)
        Assert.Equal(100D, truck.sell_price)
        Assert.Equal(-900D, truck.total_profit)
    End Sub

    <Fact>
    Public Sub StockCollect_TakesNoMoreThanIsLeft_AndMarksTheInvoiceCollectedOnceAllIs()
        Dim ddx = W.NewContext
        Dim inv = CashInvoice(ddx, (W.NewStockItem(ddx, "COLL1", 115), 2D), (W.NewStockItem(ddx, "COLL2", 115), 3D))
        Dim sc As New Inv_Invoice_Stockcollect
        sc.InitFromInvoice(ddx, ddx.Load(Of Inv_Invoice)(inv.invoiceno))
        sc.Details(0).quantity_collected = 7
        Assert.Equal(2D, sc.Details(0).quantity_collected)
        sc.Process(ddx)
        Dim collected = Function() ddx.Load(Of Inv_Invoice)(inv.invoiceno).is_stock_collected
        Assert.False(collected())

        Dim rest As New Inv_Invoice_Stockcollect
        rest.InitFromInvoice(ddx, ddx.Load(Of Inv_Invoice)(inv.invoiceno))
        Assert.True(rest.Details(0).Collected)
        rest.Details(1).quantity_collected = 3
        rest.Process(ddx)
        Assert.True(collected())
        Assert.Equal(5D, ddx.getSQLvalueDecimal("select sum(quantity_collected) from inv_invoice_detail where invoiceno=@i", New With {.i = inv.invoiceno}).Value)
    End Sub

    <Fact>
    Public Sub Invoice_ExportSIE_ImportsAsANewUnpostedInvoice_HashFollowsTheLines()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "SIEINV1", 115)
        Dim inv = CashInvoice(ddx, (st, 2D))
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "mdsie_" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Try
            Dim fn = inv.ExportSIE(folder)
            Dim copy = Inv_Invoice.FromSIE(ddx, fn)
            Assert.Null(copy.auditno)
            Assert.EndsWith("From: " & IO.Path.GetFileName(fn), copy.note)
            Dim line = Assert.Single(copy.Details)
            Assert.Equal(st.stockno, line.stockno)
            Assert.Equal(2D, line.quantity)
            Assert.Equal(115D, line.unitprice_inc)
            Assert.Equal(inv.Details(0).vattypeno, line.vattypeno)
            copy.Calc()
            Assert.Equal(230D, copy.totalinc)
            ' A sales order reads the same file.
            Dim so = melredor.Quote.Qu_Sales_Order.FromSIE(ddx, fn)
            Assert.Equal(inv.sending_warehouseno, so.sending_warehouseno)
            Assert.Equal(230D, Assert.Single(so.Details).linetotal_inc)
            ' The XML form reads back as the invoice's fields with its lines under details.
            Dim xs As New Runtime.Serialization.DataContractSerializer(GetType(Dictionary(Of String, Object)), {GetType(List(Of Dictionary(Of String, Object)))})
            Dim back = CType(xs.ReadObject(Xml.XmlReader.Create(New IO.StringReader(inv.ToXML()))), Dictionary(Of String, Object))
            Assert.Equal(inv.invoiceno, CInt(back("invoiceno")))
            Assert.Equal(st.stockno, CInt(DirectCast(back("details"), List(Of Dictionary(Of String, Object))).Single()("stockno")))
            ' The hash follows due and the lines: the invoice loaded twice matches, one more item does not.
            Dim loaded = Function()
                             Dim x = ddx.Load(Of Inv_Invoice)(inv.invoiceno)
                             x.Details.Load()
                             Return x
                         End Function
            Dim again = loaded()
            Assert.Equal(loaded().GetStableDocumentHash(), again.GetStableDocumentHash())
            again.Details(0).quantity = 3
            Assert.NotEqual(loaded().GetStableDocumentHash(), again.GetStableDocumentHash())
        Finally
            IO.Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub MaintenanceSweeps_FillOnlyTheMissingLineTextsAndDiscounts()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "MAINT1", 115)
        Dim inv = CashInvoice(ddx, (st, 3D), (st, 1D))
        ddx.runSQL("update inv_invoice_detail set description = '', lookupcode = null, discount_perc = 10, line_discount_amt = 0 where invoiceno=@i and quantity = 3", New With {.i = inv.invoiceno})
        ddx.runSQL("update inv_invoice_detail set description = 'kept' where invoiceno=@i and quantity = 1", New With {.i = inv.invoiceno})
        ddx.runSQL("update inv_invoice set currency_roe_default = 0 where invoiceno=@i", New With {.i = inv.invoiceno})

        InvoiceDetailMaintenance.Go(ddx)
        InvoiceMaintenance.Go(ddx)
        CreditNoteMaintenance.Go(ddx)

        Dim lines = ddx.Load(Of Inv_Invoice)(inv.invoiceno).Details
        lines.Load()
        Dim three = lines.First(Function(l) l.quantity = 3)
        Assert.Equal("Item MAINT1", three.description)
        Assert.Equal("MAINT1", three.lookupcode)
        Assert.Equal(30D, three.line_discount_amt)
        Assert.Equal("kept", lines.First(Function(l) l.quantity = 1).description)
        Assert.Equal(1D, ddx.Load(Of Inv_Invoice)(inv.invoiceno).currency_roe_default)
    End Sub

    <Fact>
    Public Sub QuarterAndYearViews_SumTheirMonths()
        Dim ddx = W.NewContext
        PostAJ(ddx, New Date(2011, 2, 10), W.AccBank, W.AccSales, 100)
        PostAJ(ddx, New Date(2011, 5, 10), W.AccBank, W.AccSales, 300)
        Call New GLSummary(True).Run(ddx)

        Dim q As New IncomeStatement12(ddx, 2011, 5, Nothing, N:=2, _granularity:=GranularityTypes.Quarter)
        Dim sales = q.FlatUnifiedList.First(Function(e) e.AccountNo = W.AccSales)
        Assert.Equal({300D, 100D}, {sales.Amounts(0), sales.Amounts(1)})
        Dim y As New IncomeStatement12(ddx, 2011, 6, Nothing, N:=2, _granularity:=GranularityTypes.Year)
        Assert.Equal("2011 Q2", q.Sales.Header_1)
        sales = y.FlatUnifiedList.First(Function(e) e.AccountNo = W.AccSales)
        Assert.Equal({400D, 0D}, {sales.Amounts(0), sales.Amounts(1)})
        Assert.Equal(New Date(2010, 7, 1), sales.StartDates(0))

        Dim bs As New BalanceSheet12(ddx, 2011, 5, Nothing, N:=2, _granularity:=GranularityTypes.Quarter)
        Dim bank = StatementEntry.Flatten(bs.UnifiedList).First(Function(e) e.AccountNo = W.AccBank)
        Assert.Equal(New Date(2011, 3, 31), bank.EndDates(1))
        Assert.Equal(400D, Math.Abs(bank.Amounts(0)))
        Assert.Equal(100D, Math.Abs(bank.Amounts(1)))
    End Sub

    <Fact>
    Public Sub Budget_SectionsAndProfitLinesSumTheAccountTargets_AndAreSaved()
        Dim ddx = W.NewContext
        Dim inc As New IncomeStatement12(ddx, 2013, 12, Nothing, _withgp:=True)
        Dim prev As New IncomeStatement12(ddx, 2012, 12, Nothing, _withgp:=True)
        Dim b As New Budget12 With {.inc12 = inc, .Mode = Budget12Mode.IncomeStatement, .YearToDateStart = New Date(2013, 1, 1), .Entries = New List(Of Budget12Entry)}
        Dim rows = inc.FlatUnifiedList, prevRows = prev.FlatUnifiedList
        For i = 0 To rows.Count - 1
            b.Entries.Add(New Budget12Entry(rows(i), prevRows(i), New Date(2013, 12, 1), New IndexedContainer(Of Gl_Budget), W.BranchNo))
        Next
        b.FindByAccountNo(W.AccSales).BudgetAmount1 = 1000
        b.FindByAccountNo(W.AccCos).BudgetAmount1 = -600
        b.UpdateSums()

        Assert.Equal(400D, b.FindByID(inc.GrossProfit.ID).BudgetAmount1)
        Assert.Equal(40D, b.FindByID(inc.GrossProfitMargin.ID).BudgetAmount1)
        Assert.Equal(1000D, b.FindByID(inc.Sales.ID).YearBudget)
        b.Save(ddx)
        Assert.Equal(1000D, ddx.getSQLvalueDecimal("select target from gl_budget where glaccno=@a and year_=2013 and month_=12", New With {.a = W.AccSales}).Value)
    End Sub
End Class
