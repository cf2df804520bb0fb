Imports AppCore
Imports melredor.Customer
Imports melredor.Employee
Imports melredor.GL
Imports Xunit

''' <summary>
''' One test per customer, invoice, GL and employee job, chiefly those the server, the
''' archiver and the integrations call and those that post to the ledger.
''' </summary>
Public Class CustomerAreaJobsTests
    Implements IClassFixture(Of SalesWorld)

    Private ReadOnly W As SalesWorld

    Public Sub New(world As SalesWorld)
        W = world
        ' Invoice posting opens its own contexts through the started application.
        melredor.Main.StartUp(W.App)
    End Sub

    Private Function AccountCustomer(ddx As MelreDorContext, name As String) As Dbmaster
        Dim c = W.NewCustomer(ddx, name)
        c.aktief = True
        c.creditlimit = 5000
        ddx.Save(c)
        Return c
    End Function

    ''' <summary>An invoice of one item at 115 a unit, on the customer's account.</summary>
    Private Function AccountInvoice(ddx As MelreDorContext, c As Dbmaster, code As String, qty As Decimal) As Invoice.Inv_Invoice
        Dim st = W.NewStockItem(ddx, code, 115)
        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        inv.setCust(ddx.Load(Of Dbmaster)(c.custno))
        inv.invoicetype = "A"
        Dim l = inv.addLine(st.stockno, Nothing)
        l.unitprice_inc = 115
        l.quantity = qty
        inv.Calc()
        inv.Process(ddx)
        Return inv
    End Function

    <Fact>
    Public Sub CustomerMaster_CodesContactsAddressesAndTerms()
        Dim ddx = W.NewContext
        W.App.siConfig.setConfig("customer.id.required", "False")
        W.App.siConfig.setConfig("customer.cellphone.required", "False")
        Dim c As New Dbmaster
        c.Init(ddx)
        Assert.False(c.isValid())
        Assert.Equal("Name required", c.Error)
        c.name = "Acme Imports"
        c.genDbCode()
        Assert.True(c.isValid(), c.Error)
        ddx.Save(c)
        Dim twin As New Dbmaster
        twin.Init(ddx)
        twin.name = "acme imports"
        twin.genDbCode()
        Assert.Equal("ACMEIMPORTS2", twin.dbcode)
        Assert.Equal(c.custno, Dbmaster.forDbCode(ddx, " acmeimports ").custno)

        Dim contact As New Dbcontactdetail With {.custno = c.custno, .name = "Ann", .emailaddress = "Ann@Acme.example"}
        ddx.Save(contact)
        Assert.Equal(c.custno, Dbcontactdetail.FindByEmail(ddx, " ann@acme.example").Single.custno)

        Dim adr = Dbmasteraddress.CreateOrRetrieve(ddx, c.custno, 1, " 1 Main Road ", "Suite 2", Nothing, Nothing, Nothing, Nothing, "8001", Nothing)
        Assert.Equal("1 Main Road", adr.add1)
        Assert.Equal(adr.addressno, Dbmasteraddress.CreateOrRetrieve(ddx, c.custno, 2, "1 main road", "suite 2", Nothing, Nothing, Nothing, Nothing, "8001", Nothing).addressno)

        Dim terms = Dbpaymentterms.forDays(ddx, 45)
        Assert.Equal("45 day", terms.name)
        Assert.Equal(terms.paymenttermsno, Dbpaymentterms.forDays(ddx, 45).paymenttermsno)
    End Sub

    <Fact>
    Public Sub AgeAnalysisRunner_DaysMethod_DueLeavesOutTheBucketsWithinTerms()
        Dim ddx = W.NewContext
        W.App.siConfig.setConfig("customer.ageanalysis.method", "days")
        Try
            Dim c = W.NewCustomer(ddx, "Days Customer")
            c.paymenttermsno = Dbpaymentterms.forDays(ddx, 30).paymenttermsno
            ddx.Save(c)
            W.Journal(ddx, c.custno, 100, 0, Date.Today.AddDays(-5))
            W.Journal(ddx, c.custno, 40, 0, Date.Today.AddDays(-45))
            W.Journal(ddx, c.custno, 10, 0, Date.Today.AddDays(-75))
            Dim runner As New AgeAnalysisRunner(Date.Today, New List(Of Integer) From {c.custno})
            runner.RunAsyncAndWait(ddx)
            Dim r = runner.GetResult.Single
            Assert.Equal(150D, r.b_total)
            Assert.Equal(100D, r.b_0)
            Assert.Equal(40D, r.b_30)
            Assert.Equal(10D, r.b_60)
            Assert.Equal(10D, r.due)
            Dim summary = DbMasterExtended.AgeAnalysisSummary(ddx, Date.Today)
            Assert.True(summary.b_total >= 150D)
            ' The summary due is each customer's due on that customer's terms, added up.
            Dim custnos = ddx.getSQLvalues("select custno from dbmaster").Select(Function(x) CInt(x("custno")))
            Assert.Equal(custnos.Sum(Function(n) DbMasterExtended.AgeAnalysis(ddx, n, Date.Today).due), summary.due)
        Finally
            W.App.siConfig.setConfig("customer.ageanalysis.method", "month_calendar")
        End Try
    End Sub

    <Fact>
    Public Sub CustomerMerge_MovesTransactionsAndContactsToTheMainCustomer()
        Dim ddx = W.NewContext
        Dim main = W.NewCustomer(ddx, "Merge Main")
        Dim dup = W.NewCustomer(ddx, "Merge Duplicate")
        W.Journal(ddx, main.custno, 20, 0, Date.Today)
        W.Journal(ddx, dup.custno, 80, 0, Date.Today)
        ddx.Save(New Dbcontactdetail With {.custno = dup.custno, .name = "Dup"})
        Call New CustomerMerge(main.custno).MergeFrom(ddx, dup.custno)
        Assert.Equal(100D, main.CalcBalance(ddx))
        Assert.Equal(0D, dup.CalcBalance(ddx))
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from gldetail where dbcrno=@c", New With {.c = dup.custno}).Value)
        Assert.Equal(main.custno, ddx.AllWhereProp(Of Dbcontactdetail)("name", "Dup").Single.custno)
    End Sub

    <Fact>
    Public Sub Corrections_InvoiceChangeCustomer_MovesTheInvoiceAndItsLedgerToThePayer()
        Dim ddx = W.NewContext
        Dim wrong = AccountCustomer(ddx, "Wrong Customer")
        Dim right = AccountCustomer(ddx, "Right Customer")
        Dim payer = AccountCustomer(ddx, "Right Payer")
        right.paidbyno = payer.custno
        ddx.Save(right)
        Dim inv = AccountInvoice(ddx, wrong, "CHG1", 2)
        Assert.Equal(230D, wrong.CalcBalance(ddx))

        Corrections.InvoiceChangeCustomer(ddx, inv.invoiceno, right.custno)

        Dim again = W.NewContext.Load(Of Invoice.Inv_Invoice)(inv.invoiceno)
        Assert.Equal(right.custno, again.custno.Value)
        Assert.Equal(payer.custno, again.paidbyno.Value)
        Assert.Equal(0D, wrong.CalcBalance(ddx))
        Assert.Equal(230D, payer.CalcBalance(ddx))
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from gldetail where auditno=@a and dbcrno=@c", New With {.a = inv.auditno, .c = wrong.custno}).Value)
    End Sub

    <Fact>
    Public Sub Corrections_InvoiceChangeCustomer_TakesTheLedgerOffTheOldPayer()
        Dim ddx = W.NewContext
        Dim wrong = AccountCustomer(ddx, "Paid-For Wrong Customer")
        Dim wrongPayer = AccountCustomer(ddx, "Wrong Payer")
        wrong.paidbyno = wrongPayer.custno
        ddx.Save(wrong)
        Dim right = AccountCustomer(ddx, "Own Right Customer")
        Dim inv = AccountInvoice(ddx, wrong, "CHG2", 2)
        Assert.Equal(230D, wrongPayer.CalcBalance(ddx))

        Corrections.InvoiceChangeCustomer(ddx, inv.invoiceno, right.custno)

        Assert.Equal(0D, wrongPayer.CalcBalance(ddx))
        Assert.Equal(230D, right.CalcBalance(ddx))
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from gldetail where auditno=@a and dbcrno=@c", New With {.a = inv.auditno, .c = wrong.custno}).Value)
    End Sub

    <Fact>
    Public Sub CustomerDetailTasks_MarksTheInvoicePaidOnceItsDebitIsAllocated()
        Dim ddx = W.NewContext
        Dim c = AccountCustomer(ddx, "Task Customer")
        Dim inv = AccountInvoice(ddx, c, "TASK1", 1)
        ddx.runSQL("update inv_invoice set is_paid = 1 where invoiceno=@i", New With {.i = inv.invoiceno})
        Dim isPaid = Function() ddx.getSQLvalueInt("select is_paid from inv_invoice where invoiceno=@i", New With {.i = inv.invoiceno}).Value
        Call CustomerDetailTasks.ForDateRange(Date.Today, Date.Today).RunAsyncAndWait(ddx)
        Assert.Equal(0, isPaid())
        ddx.runSQL("update dbdetail set allocations = debit where auditno=@a", New With {.a = inv.auditno})
        Call CustomerDetailTasks.ForDateRange(Nothing, Date.Today).RunAsyncAndWait(ddx)
        Assert.Equal(1, isPaid())
    End Sub

    <Fact>
    Public Sub Glaccount_LookupsBalancesAndPathMaintenance()
        Dim ddx = W.NewContext
        Dim parent = Glaccount.forName(ddx, "Lookup Assets", Nothing, "AssetCA")
        Dim acc = Glaccount.forName(ddx, "Petty Cash", parent.accountno, "AssetCA")
        acc.accountcode = "PC-01"
        ddx.Save(acc)
        Assert.Equal(acc.accountno, Glaccount.FindByAccountcode(ddx, "PC-01").accountno)
        Assert.Null(Glaccount.FindByName(ddx, "petty cash", Nothing))
        Assert.Equal(acc.accountno, Glaccount.FindByName(ddx, "petty cash", parent.accountno).accountno)
        Assert.Equal(acc.accountno, Glaccount.FindByPathName(ddx, "lookup assets>petty cash").accountno)
        Assert.Equal("AssetCA", Glacctype.findByName(ddx, " assetca ").acctype)

        ddx.runSQL("update glaccount set c_path = null where accountno=@a", New With {.a = acc.accountno})
        Glaccount.Maintenance(ddx)
        Assert.Equal("Lookup Assets>Petty Cash", W.NewContext.Load(Of Glaccount)(acc.accountno).c_path)

        Dim aj As New Gl_Adjustmentjournal
        aj.Init(ddx)
        For Each x In {(acc.accountno, 70D, 0D, #2020-03-10#), (W.AccBank, 0D, 70D, #2020-03-10#), (acc.accountno, 0D, 20D, #2020-03-20#), (W.AccBank, 20D, 0D, #2020-03-20#)}
            Dim l = aj.addLine()
            l.glaccno = x.Item1
            l.vattypeno = W.VatNone
            l.gldate = x.Item4
            If x.Item2 <> 0 Then l.debit = x.Item2
            If x.Item3 <> 0 Then l.credit = x.Item3
            l.description = "petty"
        Next
        aj.Process(ddx)
        Assert.Equal(70D, acc.BalanceAtDate(ddx, #2020-03-15#, Nothing))
        acc.recalcBalances(ddx, #2020-03-20#, Nothing)
        Assert.Equal(70D, acc.OpeningBalance)
        Assert.Equal(50D, acc.Balance)
        Assert.Equal(50D, acc.Unreconciled_Balance)
    End Sub

    <Fact>
    Public Sub FingerprintTemplates_AllAndPerEmployee()
        Dim ddx = W.NewContext
        Dim other = Employees.forCode(ddx, "finger2", "Finn")
        ddx.Save(New Emp_Fingerprint_Template With {.employeeno = W.EmpNo, .fingerposition = 1, .template_type = Emp_Fingerprint_Template.template_type_zkteco_v1, .template_data = "AAA"})
        ddx.Save(New Emp_Fingerprint_Template With {.employeeno = other.empno, .fingerposition = 2, .template_type = Emp_Fingerprint_Template.template_type_digitalpersona_xml, .template_data = "<x/>"})
        Assert.True(Emp_Fingerprint_Template.All(ddx).Count >= 2)
        Dim mine = Emp_Fingerprint_Template.AllForEmployee(ddx, other.empno)
        Assert.Equal("dp_xml", mine.Single.template_type)
    End Sub

    <Fact>
    Public Sub EftBatch_CollectsTheAgedBalanceAndPostsTheReceipt()
        Dim ddx = W.NewContext
        Dim manager = Employees.forCode(ddx, "eftmgr", "Eve")
        Dim c = W.NewCustomer(ddx, "Debit Order Customer")
        c.clerkno_empno = manager.empno
        ddx.Save(c)
        W.Journal(ddx, c.custno, 350.5D, 0, Date.Today.AddDays(-10))
        W.App.siConfig.setConfig("gl.acc.bank", W.AccBank.ToString)
        Dim batch As New Gl_Eft_Batch
        batch.Init(ddx)
        batch.PopulateFilterAccountManagerNo = manager.empno
        Assert.True(batch.Populate("agenc"))
        Assert.Equal(350.5D, batch.Detail.Single.amount)
        ddx.Save(batch)
        batch.Process()
        Assert.True(batch.is_processed)
        Assert.Equal(350.5D, W.GLNet(ddx, batch.auditno, W.AccBank))
        Assert.Equal(-350.5D, W.GLNet(ddx, batch.auditno, W.AccDebtors))
        Assert.Equal(0D, c.CalcBalance(ddx))
    End Sub

    <Fact>
    Public Sub CashUp_Process_PostsTheTakingsToTheContraAndClosesTheTillTransactions()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "CASHUP1", 115)
        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        inv.addLine(st.stockno, Nothing).unitprice_inc = 115
        inv.Calc()
        inv.amount_cash = inv.due
        inv.Calc()
        inv.Process(ddx)
        Dim cu As New Invoice.Inv_Cashup_Main
        cu.Init(ddx, Date.Today, inv.tillno, W.BranchNo)
        cu.LoadSummary(ddx)
        cu.Update()
        Assert.True(cu.total >= 115D)
        Dim contra As New Invoice.Inv_Cashup_Contra With {._ddx = ddx}
        contra.setParent(cu)
        cu.Details.Add(contra)
        contra.accountno = W.AccExpense
        contra.vatno = W.VatNone
        contra.amount = cu.total
        contra.description = "to bank"
        cu.CalcContraTotal()
        Assert.True(cu.isValid(), cu.Error)
        cu.Process(ddx)
        Assert.Equal(-cu.total, W.GLNet(ddx, cu.auditno, W.AccBank))
        Assert.Equal(cu.total, W.GLNet(ddx, cu.auditno, W.AccExpense))
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from inv_till_transaction where tillno=@t and cashupno is null", New With {.t = inv.tillno}).Value)
    End Sub

    Private Class RecordingHook
        Implements Invoice.InvoiceHook
        Public Allow As Boolean
        Public Processed As Integer
        Public Cancelled As Boolean
        Public Sub InvoiceProcess(ddx As MelreDorContext, invoice As Invoice.Inv_Invoice) Implements Invoice.InvoiceHook.InvoiceProcess
            Processed = invoice.auditno
        End Sub
        Public Sub Cancel(invoice As Invoice.Inv_Invoice) Implements Invoice.InvoiceHook.Cancel
            Cancelled = True
        End Sub
        Public Sub LineDelete(ddx As MelreDorContext, line As Invoice.Inv_Invoice_Detail) Implements Invoice.InvoiceHook.LineDelete
        End Sub
        Public Function IsValid(invoice As Invoice.Inv_Invoice) As Boolean Implements Invoice.InvoiceHook.IsValid
            Return Allow
        End Function
    End Class

    <Fact>
    Public Sub InvoiceHook_CanRefuseTheSaleAndIsToldOfItsPosting()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "HOOK1", 50)
        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        Dim hook As New RecordingHook
        inv.AddHook(hook)
        inv.addLine(st.stockno, Nothing).unitprice_inc = 50
        inv.Calc()
        inv.amount_cash = inv.due
        inv.Calc()
        Assert.False(inv.isValid())
        hook.Allow = True
        inv.Process(ddx)
        Assert.True(inv.auditno > 0)
        Assert.Equal(inv.auditno, hook.Processed)
        inv.Cancel()
        Assert.True(hook.Cancelled)
    End Sub

    <Fact>
    Public Sub GLSummaryHealthCheck_FindsAWrongMonthAndTheRepairMendsIt()
        Dim ddx = W.NewContext
        Dim aj As New Gl_Adjustmentjournal
        aj.Init(ddx)
        For Each x In {(W.AccSalary, 25D, 0D), (W.AccBank, 0D, 25D)}
            Dim l = aj.addLine()
            l.glaccno = x.Item1
            l.vattypeno = W.VatNone
            If x.Item2 <> 0 Then l.debit = x.Item2
            If x.Item3 <> 0 Then l.credit = x.Item3
            l.description = "health"
        Next
        aj.Process(ddx)
        Dim summary As New GLSummary(True)
        summary.Run(ddx)
        Assert.True(GLSummary.HealthCheck(ddx).IsHealthy)
        Assert.True(GLSummary.HealhCheckFast(ddx))

        ddx.runSQL("update gl_summary_month set debit = debit + 1 where accountno=@a", New With {.a = W.AccSalary})
        Dim res = GLSummary.HealthCheck(ddx)
        Assert.False(res.IsHealthy)
        Assert.True(res.MonthFailure)
        summary.DoMonthCheckRepair(ddx)
        Call New GLSummary().Run(ddx)
        Assert.True(GLSummary.HealthCheck(ddx).IsHealthy)
    End Sub

    <Fact>
    Public Sub FromHistory_RebuildsTheDeletedInvoiceWithItsLines()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "HIST1", 20)
        ddx.runSQL("INSERT INTO HS_DEL_INV_INVOICE (invoiceno, custno, jobcardno, totalinc, invoicedate) VALUES (880001, 0, 0, 40, CURRENT_DATE)")
        ddx.runSQL("INSERT INTO HS_DEL_INV_INVOICE_DETAIL (invoicedetailno, invoiceno, stockno, quantity, unitprice_inc) VALUES (880002, 880001, @s, 2, 20)", New With {.s = st.stockno})
        Dim inv = Invoice.Inv_InvoiceStatic.fromHistory(ddx, 880001)
        Assert.Equal(880001, inv.invoiceno)
        Assert.Null(inv.custno)
        Assert.Null(inv.jobcardno)
        Assert.Equal(40D, inv.totalinc)
        Assert.Equal(2D, inv.Details.Single.quantity)
        Assert.Equal(st.stockno, inv.Details(0).stockno)
    End Sub

    <Fact>
    Public Sub ClockOut_ClosesTheEmployeesOpenTimeClock()
        Dim ddx = W.NewContext
        Dim emp = Employees.forCode(ddx, "clock1", "Cleo")
        Assert.Null(emp.GetActiveTimeClock(ddx))
        Dim tc As New Emp_Timeclock
        tc.Init(ddx)
        tc.setEmployee(emp)
        tc.clock_in = Date.Now.AddHours(-3)
        ddx.Save(tc)
        Assert.Equal(tc.timeclockno, emp.GetActiveTimeClock(ddx).timeclockno)
        emp.ClockOut(ddx)
        Assert.Null(emp.GetActiveTimeClock(ddx))
        Assert.NotNull(W.NewContext.Load(Of Emp_Timeclock)(tc.timeclockno).clock_out)
    End Sub

    <Fact>
    Public Sub EmployeeWorkload_CountsOpenQuotesAndDueFollowUps()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Workload Customer")
        Dim q As New melredor.Quote.Quote
        q.Init(ddx)
        q.setCust(c)
        q.employeeno = W.EmpNo
        q.datequote = Date.Today.AddDays(-40)
        ddx.Save(q)
        Dim conv As New Dbconversations
        conv.Init(ddx)
        conv.custno = c.custno
        conv.followupdate = Date.Today.AddDays(2)
        Assert.True(conv.isValid())
        ddx.Save(conv)
        Assert.True(Employees.ActiveQuoteCount(ddx, W.EmpNo) >= 1)
        Assert.Equal(1, Employees.OldQuotesCount(ddx, W.EmpNo, 30))
        Assert.Equal(1, Employees.FollowupCount(ddx, W.EmpNo, Date.Today.AddDays(2), Date.Today.AddDays(2)))
        Assert.Equal(0, Employees.FollowupCount(ddx, W.EmpNo, Date.Today, Date.Today.AddDays(1)))
    End Sub
End Class
