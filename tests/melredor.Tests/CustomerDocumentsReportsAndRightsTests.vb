Imports AppCore
Imports melredor.Common
Imports melredor.Customer
Imports melredor.Employee
Imports melredor.GL
Imports Xunit

''' <summary>
''' One test per customer, invoice, GL and employee job: sales order deposits, invoices built from other documents, the 12-period and
''' cash-flow reports, the account tree the archiver flattens, log-in and rights, payment-run
''' reversal and the automatic clock-out.
''' </summary>
Public Class CustomerDocumentsReportsAndRightsTests
    Implements IClassFixture(Of SalesWorld)

    Private ReadOnly W As SalesWorld

    Public Sub New(world As SalesWorld)
        W = world
        ' Invoice posting and the reports open their own contexts through the started application.
        melredor.Main.StartUp(W.App)
    End Sub

    Private Function SalesOrder(ddx As MelreDorContext, c As Dbmaster, code As String, qty As Decimal) As melredor.Quote.Qu_Sales_Order
        Dim st = W.NewStockItem(ddx, code, 115)
        Dim so As New melredor.Quote.Qu_Sales_Order
        so.Init(ddx)
        so.customerno = c.custno
        so.paytype = "A"
        Dim l = so.addLine(st.stockno, Nothing)
        l.unitprice_inc = 115
        l.quantity = qty
        so.Calc()
        ddx.Save(so)
        so.Details.Save(ddx)
        Return so
    End Function

    Private Function SOPayment(ddx As MelreDorContext, so As melredor.Quote.Qu_Sales_Order) As Dbpayment
        Dim p As New Dbpayment
        p.Init(ddx)
        p.custno = so.customerno
        p.salesorderno = so.salesorderno
        Return p
    End Function

    <Fact>
    Public Sub SalesOrderDeposit_ReversedInPart_ThenCancelledRefundsTheRestLessTheFee()
        Dim ddx = W.NewContext
        W.App.siConfig.setConfig("gl.acc.salesorder.cancellation_fee", W.AccSales.ToString)
        Dim c = W.NewCustomer(ddx, "Deposit Customer")
        Dim so = SalesOrder(ddx, c, "DEP1", 10)
        Dim dep = SOPayment(ddx, so)
        dep.amttendered = 500
        dep.cashamount = 500
        dep.description = "deposit"
        dep.Process(ddx, False)
        Assert.Equal(500D, ddx.Load(Of melredor.Quote.Qu_Sales_Order)(so.salesorderno).deposit_amount_paid)

        Dim rev = SOPayment(ddx, so)
        rev.ReverseAmountCash = 200
        rev.ReverseSalesOrderPayment(ddx)
        Assert.Equal(-200D, W.GLNet(ddx, rev.auditno.Value, W.AccBank))
        Assert.Equal(300D, W.NewContext.Load(Of melredor.Quote.Qu_Sales_Order)(so.salesorderno).deposit_amount_paid)

        Dim cancel = SOPayment(ddx, so)
        cancel.amount_cancellation_fee = 115
        Assert.Equal(185D, cancel.RefundAmountDue)
        cancel.CancelSalesOrder(ddx)
        Assert.Equal(-185D, W.GLNet(ddx, cancel.auditno.Value, W.AccBank))
        Assert.Equal(-100D, W.GLNet(ddx, cancel.auditno.Value, W.AccSales))
        Assert.Equal(-15D, W.GLNet(ddx, cancel.auditno.Value, W.AccVatOut))
        Dim after = W.NewContext.Load(Of melredor.Quote.Qu_Sales_Order)(so.salesorderno)
        Assert.True(after.is_cancelled)
        Assert.Equal(0D, after.deposit_amount_paid)
        Assert.Equal(0D, c.CalcBalance(ddx))
    End Sub

    <Fact>
    Public Sub InvoiceFromSalesOrder_InvoicesTheAllocatedLinesAndCompletesTheOrder_ACopyPostsAgain()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Order Customer")
        c.aktief = True
        c.creditlimit = 5000
        ddx.Save(c)
        Dim so = SalesOrder(ddx, c, "SOINV1", 2)
        ' Allocated by hand: the fixture holds no stock to allocate from.
        so.Details(0).quantity_allocated = 2
        so.CheckLinesThatCanHasBeenAllocated()
        so.Details.Save(ddx)

        Dim inv As New Invoice.Inv_Invoice
        inv.InitFromSalesOrder(ddx, so)
        inv.Calc()
        inv.Process(ddx)
        Assert.Equal(230D, c.CalcBalance(ddx))
        Dim after = W.NewContext.Load(Of melredor.Quote.Qu_Sales_Order)(so.salesorderno)
        Assert.True(after.is_complete)
        after.Details.Load()
        Assert.Equal(2D, after.Details.Single.quantity_invoiced)

        Dim copy As New Invoice.Inv_Invoice
        copy.InitFromInvoice(ddx, W.NewContext.Load(Of Invoice.Inv_Invoice)(inv.invoiceno))
        Assert.Equal(c.custno, copy.custno.Value)
        copy.Calc()
        copy.Process(ddx)
        Assert.NotEqual(inv.invoiceno, copy.invoiceno)
        Assert.Equal(460D, c.CalcBalance(ddx))
    End Sub

    <Fact>
    Public Sub TwelveMonthAndPreviousPeriodReports_PutEachMonthInItsColumn()
        Dim ddx = W.NewContext
        ' An account of its own: the other tests of this class post to the shared sales account
        ' in earlier years, which the balances to each period's end would take in.
        Dim acc = Glaccount.forName(ddx, "Period Sales", Nothing, "IncOPSales").accountno
        W.PostAJ(ddx, New Date(2017, 4, 10), (W.AccBank, 500D, 0D), (acc, 0D, 500D))
        W.PostAJ(ddx, New Date(2017, 5, 10), (W.AccBank, 300D, 0D), (acc, 0D, 300D))
        Call New GLSummary(True).Run(ddx)

        Dim inc As New IncomeStatement12(ddx, 2017, 5, Nothing, N:=2)
        Dim sales = inc.FlatUnifiedList.First(Function(e) e.AccountNo = acc)
        Assert.Equal(300D, sales.Amounts(0))
        Assert.Equal(500D, sales.Amounts(1))

        Dim tb As New TrialBalanceWithPreviousPeriod(New Date(2017, 5, 1), New Date(2017, 5, 31))
        tb.Run(ddx)
        Assert.Equal(New Date(2017, 4, 30), tb.PrevDateTo)
        ' Not a date range: balances to each period's end.
        Assert.Equal(800D, tb.DataCurrent.First(Function(a) a.AccountNo = acc).SumCredit)
        Assert.Equal(500D, tb.DataPrevious.First(Function(a) a.AccountNo = acc).SumCredit)
    End Sub

    <Fact>
    Public Sub CashFlowAndRatios_FromTheTwoPeriodsStatements()
        Dim ddx = W.NewContext
        W.PostAJ(ddx, New Date(2016, 5, 10), (W.AccBank, 1000D, 0D), (W.AccSales, 0D, 1000D))
        W.PostAJ(ddx, New Date(2016, 6, 10), (W.AccExpense, 400D, 0D), (W.AccBank, 0D, 400D))
        Call New GLSummary(True).Run(ddx)

        Dim cf As New CashFlow(New Date(2016, 6, 1), New Date(2016, 6, 30), Nothing)
        Assert.Equal(New Date(2016, 5, 31), cf.DatePrevious)
        Assert.Equal(-400D, cf.NetChange.Amount_3)

        Dim inc As New IncomeStatement(New Date(2016, 5, 1), New Date(2016, 6, 30), oddx:=ddx)
        Dim bs As New BalanceSheet(New Date(2016, 6, 30), Nothing, oddx:=ddx, IncomeStatementBegin:=New Date(2016, 1, 1))
        Dim m As New AccountingMeasures2(inc, bs)
        Assert.Equal(600D, inc.NettProfitAfterTax)
        Assert.Equal(1000D, m.Revenue())
    End Sub

    <Fact>
    Public Sub AccountSummaryTree_FlattensParentsBeforeChildren_AndLedgerDateAndReconcileChecks()
        Dim ddx = W.NewContext
        Dim parent = Glaccount.forName(ddx, "Tree Assets", Nothing, "AssetCA")
        Dim child = Glaccount.forName(ddx, "Till Float", parent.accountno, "AssetCA")
        Dim aj = W.PostAJ(ddx, New Date(2015, 2, 10), (child.accountno, 60D, 0D), (W.AccSales, 0D, 60D))
        Call New GLSummary(True).Run(ddx)

        Dim s As New sGLaccount_Summary
        s.Run(New Date(2015, 2, 1), New Date(2015, 2, 28), 1000, Nothing, ddx)
        Dim flat = sGLaccount_Summary.Flatten(s.Accounts)
        Dim ip = flat.FindIndex(Function(a) a.AccountNo = parent.accountno)
        Dim ic = flat.FindIndex(Function(a) a.AccountNo = child.accountno)
        Assert.True(ip >= 0 AndAlso ic > ip)
        Assert.Equal(60D, flat(ic).Debit)
        Assert.Equal(60D, flat(ip).SumDebit)

        Assert.Equal(New Date(2015, 2, 10), Gldetail.FirstGLDate(ddx))
        Dim audit = aj.Detail(0).auditno.Value
        Assert.False(Gldetail.IsAuditNoReconciled(ddx, audit))
        ddx.runSQL("update glaccount set reconcilable = 1 where accountno=@a", New With {.a = child.accountno})
        ddx.runSQL("update gldetail set reconciled = 1 where auditno=@a", New With {.a = audit})
        Assert.True(Gldetail.IsAuditNoReconciled(ddx, audit))
        Assert.False(Gldetail.IsAuditNoVatReconciled(ddx, audit))
    End Sub

    <Fact>
    Public Sub CheckCredentials_AndSecurityAccess_FollowTheGroup()
        Dim ddx = W.NewContext
        ddx.runSQL("INSERT INTO C_SECURITY_GROUP (secgroupno, description, is_allow_by_default) VALUES (2, 'Clerks', 0)")
        Dim grp = ddx.Load(Of C_Security_Group)(2)
        Dim emp = Employees.forCode(ddx, "clerk7", "Cleo")
        emp.passw = "secret"
        emp.aktief = True
        emp.securitygroupno = grp.secgroupno
        ddx.Save(emp)
        Dim ob = C_Security_Object.forName(ddx, "melredor.Invoice.Inv_Invoice")
        ddx.Save(New C_Security_Access With {.secobno = ob.secobno, .secgroupno = grp.secgroupno, .can_view = True})

        ' The password is kept as a salted hash, not as the text.
        Dim stored = CStr(ddx.getSQLvalue("select passw from employees where empno=@e", New With {.e = emp.empno}))
        Assert.DoesNotContain("secret", stored)
        Dim ex = Assert.Throws(Of Exception)(Function() Employees.CheckCredentials("CLERK7", "wrong"))
        Assert.Equal("Password incorrect", ex.Message)
        Dim who = Employees.CheckCredentials(emp.empno.ToString, "secret")
        Assert.Equal(emp.empno, who.empno)
        Dim inv = who.getSecurityAccess(Of Invoice.Inv_Invoice)()
        Assert.True(inv.can_view)
        Assert.False(inv.can_edit)
        Assert.False(who.getSecurityAccess("some.other.Form").can_view)
        ' A password stored as text before passwords were hashed still lets its user in.
        ddx.runSQL("update employees set passw = 'before' where empno=@e", New With {.e = emp.empno})
        Assert.Equal(emp.empno, Employees.CheckCredentials("clerk7", "before").empno)

        ddx.runSQL("update employees set aktief = 0 where empno=@e", New With {.e = emp.empno})
        Assert.Equal("User not active", Assert.Throws(Of Exception)(Function() Employees.CheckCredentials("clerk7", "before")).Message)
    End Sub

    <Fact>
    Public Sub PaymentRun_Reverse_TakesTheSalaryJournalOffTheLedger()
        Dim ddx = W.NewContext
        Dim payeAcc = Glaccount.forName(ddx, "PAYE", Nothing, "LiabC").accountno
        W.App.siConfig.setConfig("gl.acc.paye", payeAcc.ToString)
        W.App.siConfig.setConfig("gl.acc.uif", payeAcc.ToString)
        Dim emp = Employees.forCode(ddx, "payrev1", "Ray")
        emp.NormalEarnings.Load(ddx, False)
        Dim ne = emp.NormalEarnings.AddNew
        ne.description = "Basic"
        ne.amount = 800
        ne.glaccno = W.AccSalary
        ne.setEmployee(emp)
        emp.NormalEarnings.Save(ddx)
        Dim run As New Emp_Payment_Run
        run.Init(ddx)
        run.payglaccno = W.AccBank
        run.Generate(ddx)
        run.Process(ddx)
        Dim ajno = run.ajno.Value
        Dim posted = Function() ddx.getSQLvalueInt("select count(*) from gldetail where module='AJ' and docrefno=@j", New With {.j = ajno}).Value
        Assert.True(posted() > 0)

        run.Reverse(ddx)
        Assert.False(run.processed)
        Assert.Null(run.ajno)
        Assert.Equal(0, posted())
        Assert.False(ddx.Exists(Of Gl_Adjustmentjournal)(ajno))
    End Sub

    <Fact>
    Public Sub AutoClockOut_ClosesOnlyEntriesOpenADayOrMore_AtTheSetTime()
        Dim ddx = W.NewContext
        W.App.siConfig.setConfig("employee.timeclock.auto_clockout.enabled", "True")
        W.App.siConfig.setConfig("employee.timeclock.auto_clockout.time", "23:59")
        Try
            Dim emp = Employees.forCode(ddx, "auto1", "Otto")
            Dim open = Function(clockin As Date)
                           Dim tc As New Emp_Timeclock
                           tc.Init(ddx)
                           tc.setEmployee(emp)
                           tc.clock_in = clockin
                           ddx.Save(tc)
                           Return tc.timeclockno
                       End Function
            Dim old = open(Date.Today.AddDays(-2).AddHours(8))
            Dim recent = open(Date.Now.AddMinutes(-30))
            Emp_Timeclock.AutoClockOut(ddx)
            Dim o = W.NewContext.Load(Of Emp_Timeclock)(old)
            Assert.Equal(Date.Today.AddDays(-2).AddHours(23).AddMinutes(59), o.clock_out.Value)
            Assert.Equal("Auto Clock Out", o.note)
            Assert.Null(W.NewContext.Load(Of Emp_Timeclock)(recent).clock_out)
        Finally
            W.App.siConfig.setConfig("employee.timeclock.auto_clockout.enabled", "False")
        End Try
    End Sub

    <Fact>
    Public Sub AutoClockOut_AnEveningClockInClosesAtTheSetTimeOnTheNextDay()
        Dim ddx = W.NewContext
        W.App.siConfig.setConfig("employee.timeclock.auto_clockout.enabled", "True")
        W.App.siConfig.setConfig("employee.timeclock.auto_clockout.time", "17:30")
        Try
            Dim tc As New Emp_Timeclock
            tc.Init(ddx)
            tc.setEmployee(Employees.forCode(ddx, "auto2", "Nora"))
            tc.clock_in = Date.Today.AddDays(-3).AddHours(20)
            ddx.Save(tc)
            Emp_Timeclock.AutoClockOut(ddx)
            Assert.Equal(Date.Today.AddDays(-2).AddHours(17).AddMinutes(30), W.NewContext.Load(Of Emp_Timeclock)(tc.timeclockno).clock_out.Value)
        Finally
            W.App.siConfig.setConfig("employee.timeclock.auto_clockout.enabled", "False")
        End Try
    End Sub

    <Fact>
    Public Sub LoyaltyPoints_ConvertAtTheCardRate_AndCustomPointsAddToTheCustomer()
        Dim ddx = W.NewContext
        Dim card As New Db_Loyaltycard_Type With {.points_per_rand = 10}
        Assert.Equal(15D, card.PointsToValue(150))
        Assert.Equal(150D, card.ValueToPoints(15))
        Assert.Equal(7D, New Db_Loyaltycard_Type With {.points_per_rand = 0}.PointsToValue(7))
        Dim c = W.NewCustomer(ddx, "Points Customer")
        Db_Loyaltycard_Type.AddCustomPoints(c, 40.7D)
        Db_Loyaltycard_Type.AddCustomPoints(c, 2)
        Assert.Equal(42D, W.NewContext.Load(Of Dbmaster)(c.custno).loyaltycard_points)
    End Sub

    <Fact>
    Public Sub CustomerGrowth_SlopeAndAveragesOfTheMonthlySales()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Growing Customer")
        c.aktief = True
        c.creditlimit = 5000
        ddx.Save(c)
        Dim st = W.NewStockItem(ddx, "GROW1", 115)
        Dim first = New Date(Date.Today.Year, Date.Today.Month, 1)
        For m = 1 To 3
            Dim inv As New Invoice.Inv_Invoice
            inv.Init(ddx)
            inv.setCust(ddx.Load(Of Dbmaster)(c.custno))
            inv.invoicetype = "A"
            Dim l = inv.addLine(st.stockno, Nothing)
            l.unitprice_inc = 115
            l.quantity = 4 - m
            inv.Calc()
            inv.Process(ddx)
            ddx.runSQL("update inv_invoice set invoicedate=@d where invoiceno=@i", New With {.d = first.AddMonths(-m), .i = inv.invoiceno})
        Next
        Dim calc As New CustomerGrowthCalculator
        calc.RunAsyncAndWait(ddx)
        Dim r = calc.ResultValues.Single(Function(x) x.customerno = c.custno)
        ' 100, 200 and 300 in the last three months, nothing before.
        Assert.Equal(100D, r.growth_3m)
        Assert.Equal(200D, r.avg_3m)
        Assert.Equal(100D, r.avg_6m)
        Assert.Equal(50D, r.avg_12m)
    End Sub

    <Fact>
    Public Sub TillNumbers_MachineTillIsMadeOnce_EmployeeLinkWins_LastInvoicePerTill()
        Dim ddx = W.NewContext
        For Each m In {901, 904, 905}
            ddx.runSQL("INSERT INTO C_COMPUTERCLIENTS (machineno, computername) VALUES (@m, 'PC')", New With {m})
        Next
        Dim made = Invoice.Inv_Tillno.GetTillNo(ddx, 901, 902)
        Assert.Equal(made, Invoice.Inv_Tillno.GetTillNo(ddx, 901, 902))
        Dim other = Invoice.Inv_Tillno.GetTillNo(ddx, 905, 906)
        Assert.NotEqual(made, other)
        Dim emp = Employees.forCode(ddx, "tillemp", "Tim").empno
        ddx.Save(New Invoice.Inv_Till_Employee With {.tillno = other, .employeeno = emp})
        Assert.Equal(other, Invoice.Inv_Tillno.GetTillNo(ddx, 904, emp))

        Dim st = W.NewStockItem(ddx, "TILL1", 10)
        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        inv.tillno = made
        inv.addLine(st.stockno, Nothing).unitprice_inc = 10
        inv.Calc()
        inv.amount_cash = inv.due
        inv.Calc()
        inv.Process(ddx)
        Assert.Equal(inv.invoiceno, ddx.Load(Of Invoice.Inv_Tillno)(made).LastInvoiceNo)
    End Sub

    <Fact>
    Public Sub InvoiceFromJobcard_TakesTheLinesOfTheLoadedCard()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "JOB1", 115)
        Dim jc As New melredor.Jobcard_.Jobcard
        jc.Init(ddx)
        jc.addLine(st.stockno, Nothing).quantity = 2
        ddx.Save(jc)
        jc.Details.Save(ddx)
        Dim inv As New Invoice.Inv_Invoice
        inv.InitFromJobcard(ddx, ddx.Load(Of melredor.Jobcard_.Jobcard)(jc.jobno))
        Assert.Equal(2D, Assert.Single(inv.Details).quantity)
    End Sub

    <Fact>
    Public Sub Dashboard_Sales_CashSaleCountsInCashSales()
        Dim ddx = W.NewContext
        Dim sales = Function()
                        Dim d As New melredor.Dashboard.DashboardMain
                        d.Run(W.NewContext)
                        Return d.GetElement(Of melredor.Dashboard.Sales2)()
                    End Function
        Dim before = sales()
        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        inv.addLine(W.NewStockItem(ddx, "DASH1", 230).stockno, Nothing).unitprice_inc = 230
        inv.Calc()
        inv.amount_cash = inv.due
        inv.Calc()
        inv.Process(ddx)
        Assert.Equal(200D, sales().CashSales - before.CashSales)
    End Sub
End Class
