Imports AppCore
Imports melredor.Customer
Imports melredor.Employee
Imports melredor.GL
Imports Xunit

''' <summary>
''' One test per customer, invoice, GL and payroll job, then rules with
''' the worked numbers of the code's comments.
''' </summary>
Public Class CustomerGLAndPayrollRulesTests
    Implements IClassFixture(Of SalesWorld)

    Private ReadOnly W As SalesWorld

    Public Sub New(world As SalesWorld)
        W = world
        ' Invoice posting opens its own contexts through the started application.
        melredor.Main.StartUp(W.App)
    End Sub

    <Fact>
    Public Sub Statement_SplitsOpeningBalanceFromThePeriodsTransactions()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Statement Customer")
        Dim first = New Date(Date.Today.Year, Date.Today.Month, 1)
        W.Journal(ddx, c.custno, 100, 0, first.AddMonths(-1))
        W.Journal(ddx, c.custno, 50, 0, first)
        Dim st As New Rpt.Customer_Statement(ddx, c, first, Utils.DateLastDayOfMonth(first))
        Assert.Equal(100D, st.OpeningBalance)
        Assert.Single(st.CurrentTransactions)
        Assert.Equal(2, st.TransactionHistory.Count)
        Assert.Equal(150D, st.TransactionHistory.Last.RunningBalance)
        Assert.Equal(150D, st.AgeAnalysis.b_total)
    End Sub

    <Fact>
    Public Sub Interest_IsAMonthOfTheYearlyRateOnTheOverdueAmount()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Interest Customer")
        W.Journal(ddx, c.custno, 1200, 0, Date.Today.AddMonths(-2))
        W.App.siConfig.setConfig("customer.interest.rate_neg", "18")
        Dim r = DbMasterExtended.CalculateInterest(ddx, c.custno, Date.Today)
        Assert.Equal(1200D, r.amount)
        Assert.Equal(18D, r.amt_interest)
        Assert.Null(DbMasterExtended.CalculateInterest(ddx, W.NewCustomer(ddx, "No Balance").custno, Date.Today))
    End Sub

    <Fact>
    Public Sub CreditAvailable_IsTheLimitLessTheBalance()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Credit Customer")
        c.creditlimit = 1000
        ddx.Save(c)
        W.Journal(ddx, c.custno, 400, 0, Date.Today)
        Assert.Equal(600D, W.NewContext.Load(Of Dbmaster)(c.custno).CreditAvailable)
    End Sub

    <Fact>
    Public Sub Payment_Process_PostsCashAgainstTheDebtorsControlOnce()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Paying Customer")
        W.Journal(ddx, c.custno, 300, 0, Date.Today.AddDays(-3))
        Dim p As New Dbpayment
        p.Init(ddx)
        p.custno = c.custno
        p.amttendered = 300
        p.cashamount = 300
        p.description = "payment"
        p.Process(ddx, True)
        Assert.Equal(300D, W.GLNet(ddx, p.auditno.Value, W.AccBank))
        Assert.Equal(-300D, W.GLNet(ddx, p.auditno.Value, W.AccDebtors))
        Assert.Equal(0D, c.CalcBalance(ddx))
        Assert.Equal(300D, ddx.getSQLvalueDecimal("select allocations from dbdetail where custno=@c and debit > 0", New With {.c = c.custno}).Value)
        Dim ex = Assert.Throws(Of InvalidBizException)(Sub() p.Process(ddx, True))
        Assert.Equal("AuditNo not nothing can't post twice!", ex.Message)
    End Sub

    <Fact>
    Public Sub RecurringRun_InvoicesTheDueScheduleAndMovesItsNextDate()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Recurring Customer")
        c.aktief = True
        ddx.Save(c)
        Dim st = W.NewStockItem(ddx, "RECUR1", 115)
        Dim ri As New Invoice.Inv_Recur_Invoice
        ri.Init(ddx)
        ri.custno = c.custno
        ri.next_date = Date.Today
        ri.addLine(st.stockno, Nothing).quantity = 1
        ri.Details(0).unitprice_inc = 115
        ri.Calc()
        ddx.Save(ri)
        ri.Details.Save(ddx)

        Dim runner As New Invoice.Invoice_Recurring_Runner
        runner.RunDate(ddx, Date.Today)
        Assert.Empty(runner.Errors)
        Dim again = W.NewContext.Load(Of Invoice.Inv_Recur_Invoice)(ri.recurinvoiceno)
        Assert.Equal(Date.Today.AddMonths(1), again.next_date.Value.Date)
        Assert.Equal(115D, W.NewContext.Load(Of Dbmaster)(c.custno).CalcBalance(ddx))
    End Sub
    <Fact>
    Public Sub RecurringMonthly_FromTheLastDayOfAMonth_MovesToTheNextMonth()
        Dim ddx = W.NewContext
        Dim ri As New Invoice.Inv_Recur_Invoice
        ri.Init(ddx)
        ri.next_date = New Date(2025, 1, 31)
        ri.OnInvoice(ddx, New Invoice.Inv_Invoice)
        Assert.Equal(New Date(2025, 2, 28), ri.next_date.Value)
    End Sub
    <Fact>
    Public Sub CreditApplication_ScoresTheBusinessFormAndChecksTheCardNumber()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Applicant")
        Dim form As New Common.C_Businessform With {.description = "Pty Ltd", .points = 7}
        ddx.Save(form)
        Dim prop As New DbcrapplicationProp(c)
        prop.LoadOrCreate()
        Dim app = prop.Other
        app.businessformno = form.businessformno
        ddx.Save(app)
        Assert.Equal(7, prop.Other.CreditScore())
        Dim errs = CType(app, ComponentModel.IDataErrorInfo)
        app.creditcardno = "7992 7398 713"
        Assert.True(String.IsNullOrEmpty(errs("creditcardno")))
        app.creditcardno = "79927398710"
        Assert.Equal("Invalid card number", errs("creditcardno"))
    End Sub

    <Fact>
    Public Sub PromoVoucher_OpensWithItsAmountAndRefusesATakenNumber()
        Dim ddx = W.NewContext
        Dim no = Invoice.Inv_Gift_Voucher.GeneratePromoVoucher(ddx, 250, Date.Today.AddMonths(1), "PROMO250")
        Assert.True(Invoice.Inv_Gift_Voucher.Exists(ddx, " promo250 "))
        Dim v = Invoice.Inv_Gift_Voucher.FindOrCreate(ddx, no)
        Assert.Equal(250D, v.balance)
        Assert.True(v.is_promotional)
        Assert.Throws(Of InvalidBizException)(Function() Invoice.Inv_Gift_Voucher.GeneratePromoVoucher(ddx, 10, Nothing, "promo250"))
    End Sub

    <Fact>
    Public Sub PriceContract_PriceIsUsedOnTheCustomersInvoiceLine()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "CONTR1", 115)
        Dim pc As New Db_Price_Contract
        pc.Init(ddx)
        pc.name = "Special"
        ddx.Save(pc)
        pc.AddItem(ddx, st).unitprice_inc = 80
        Assert.Same(pc.FindItem(st.stockno), pc.AddItem(ddx, st))
        pc.Details.Save(ddx)
        Dim c = W.NewCustomer(ddx, "Contract Customer")
        c.pricecontractno = pc.pricecontractno
        ddx.Save(c)

        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        inv.setCust(ddx.Load(Of Dbmaster)(c.custno))
        Assert.Equal(80D, inv.addLine(st.stockno, Nothing).unitprice_inc)
    End Sub

    <Fact>
    Public Sub TrialBalanceIncomeStatementAndBalanceSheet_FromThePeriodsJournals()
        Dim ddx = W.NewContext
        Dim d = New Date(2019, 6, 15)
        W.PostAJ(ddx, d, (W.AccBank, 500D, 0D), (W.AccSales, 0D, 500D))
        W.PostAJ(ddx, d, (W.AccExpense, 120D, 0D), (W.AccBank, 0D, 120D))
        Call New GLSummary(True).Run(ddx)

        Dim tb As New TrialBalance(New Date(2019, 6, 1), New Date(2019, 6, 30))
        tb.Run(ddx)
        Assert.Equal(500D, tb.DebitTotal)
        Assert.Equal(500D, tb.CreditTotal)

        Dim inc As New IncomeStatement(New Date(2019, 6, 1), New Date(2019, 6, 30), oddx:=ddx)
        Assert.Equal(500D, inc.AllSalesTotal)
        Assert.Equal(380D, inc.NettProfitAfterTax)

        Dim bs As New BalanceSheet(New Date(2019, 6, 30), Nothing, oddx:=ddx, IncomeStatementBegin:=New Date(2019, 1, 1))
        Assert.Equal(380D, bs.AssetTotal)
        Assert.Equal(380D, bs.ComputedProfitLoss)
    End Sub
    Private Function Payslip(ddx As MelreDorContext, todate As Date, earnings As Decimal) As Emp_Payslip
        Dim ps As New Emp_Payslip
        ps.Init(ddx)
        ps.setEmployee(ddx.Load(Of Employees)(W.EmpNo))
        ps.fromdate = New Date(todate.Year, todate.Month, 1)
        ps.todate = todate
        Dim e = ps.Earnings.AddNew
        e.description = "Salary"
        e.amount = earnings
        e.setPayslip(ps)
        ps.CalcTax()
        ps.Calc()
        Return ps
    End Function

    <Fact>
    Public Sub PayslipDetailSummary_TwoLikeEarningsLinesBothCount()
        Dim ddx = W.NewContext
        ddx.runSQL("insert into emp_payment_run (paymentrunno, processed) values (9201, 1)")
        ddx.runSQL("insert into emp_payslip (payslipno, employeeno, paymentrunno) values (9201, @e, 9201)", New With {.e = W.EmpNo})
        For Each n In {9201, 9202}
            ddx.runSQL("insert into emp_payslip_earnings (pkno, payslipno, description, amount) values (@n, 9201, 'Overtime', 150)", New With {n})
        Next
        Dim q As New melredor.Queries.employee_payslip_detail_summary_qry(ddx)
        q.AddWhere("payslipno", 9201)
        q.Run()
        Assert.Equal(300D, q.List.Sum(Function(r) r.amount))
    End Sub

    <Fact>
    Public Sub Payslip_2015_PayeFromTheTableLessRebate_UifCapped()
        Dim ps = Payslip(W.NewContext, New Date(2014, 6, 30), 20000)
        ' 240 000 a year: 31 419 + (240 000 - 174 550) x 25 % = 47 781.50, less 12 726, / 12, cut to cents.
        Assert.Equal(2921.29D, ps.DeductionByTag("paye").amount)
        Assert.Equal(148.72D, ps.DeductionByTag("uif").amount)
        Assert.Equal(148.72D, ps.CompanyContribByTag("uif-employer").amount)
        Assert.Equal(20000D - 2921.29D - 148.72D, ps.netpay)
    End Sub

    <Fact>
    Public Sub Payslip_2023_UifCapIs17712_AndSdlIsOnePercent()
        ' SDL is off unless turned on (the setting is registered with False).
        W.App.siConfig.setConfig("employee.payslip.sdl.enabled", "True")
        Try
            Dim ps = Payslip(W.NewContext, New Date(2022, 6, 30), 20000)
            Assert.Equal(177.12D, ps.DeductionByTag("uif").amount)
            Assert.Equal(200D, ps.CompanyContribByTag("sdl-employer").amount)
        Finally
            W.App.siConfig.setConfig("employee.payslip.sdl.enabled", "False")
        End Try
    End Sub

    <Fact>
    Public Sub Payslip_2024_PensionCapIs27_5PercentOfThePeriodsEarnings()
        Dim ddx = W.NewContext
        Dim ps As New Emp_Payslip
        ps.Init(ddx)
        ps.setEmployee(ddx.Load(Of Employees)(W.EmpNo))
        ps.fromdate = New Date(2023, 6, 1)
        ps.todate = New Date(2023, 6, 30)
        Dim e = ps.Earnings.AddNew
        e.description = "Salary"
        e.amount = 200000
        e.setPayslip(ps)
        Dim d = ps.Deductions.AddNew
        d.description = "Pension"
        d.amount = 60000
        d.taxcodeno = Emp_Taxincomecodes.PensionCode(ddx).taxincomecodeno
        d.setPayslip(ps)
        ps.CalcTax()
        ' 27.5 % of 200 000 caps the pension at 55 000: 1 740 000 a year, 251 258 + 881 400 x 41 % - 17 235, / 12.
        Assert.Equal(49640.33D, ps.DeductionByTag("paye").amount)
    End Sub

    <Fact>
    Public Sub PaymentRun_PostsEarningsDeductionsAndTheNetPayment()
        Dim ddx = W.NewContext
        Dim loanAcc = Glaccount.forName(ddx, "Staff Loans", Nothing, "LiabC").accountno
        Dim payeAcc = Glaccount.forName(ddx, "PAYE and UIF", Nothing, "LiabC").accountno
        W.App.siConfig.setConfig("gl.acc.paye", payeAcc.ToString)
        W.App.siConfig.setConfig("gl.acc.uif", payeAcc.ToString)
        Dim emp = Employees.forCode(ddx, "payee1", "Pat")
        emp.NormalEarnings.Load(ddx, False)
        Dim ne = emp.NormalEarnings.AddNew
        ne.description = "Basic"
        ne.amount = 1000
        ne.glaccno = W.AccSalary
        ne.setEmployee(emp)
        emp.NormalDeductions.Load(ddx, False)
        Dim nd = emp.NormalDeductions.AddNew
        nd.description = "Loan"
        nd.amount = 250
        nd.glaccno = loanAcc
        nd.setEmployee(emp)
        emp.NormalEarnings.Save(ddx)
        emp.NormalDeductions.Save(ddx)

        Dim run As New Emp_Payment_Run
        run.Init(ddx)
        run.payglaccno = W.AccBank
        run.Generate(ddx)
        Dim ps = run.PayslipForEmpno(emp.empno)
        Assert.Equal(750D, ps.netpay)
        run.Process(ddx)
        Assert.True(run.processed)
        Dim audit = ddx.getSQLvalueInt("select max(auditno) from gldetail where module='AJ' and docrefno=@j", New With {.j = run.ajno}).Value
        Assert.Equal(-250D, W.GLNet(ddx, audit, loanAcc))
        Assert.Equal(-750D, ddx.getSQLvalueDecimal("select sum(debit-credit) from gldetail where auditno=@a and accountno=@acc and description like '%payee1%'", New With {.a = audit, .acc = W.AccBank}).Value)
    End Sub

    <Fact>
    Public Sub TimeClock_NightHoursAndOvertimeBeyondNineHours()
        Dim ddx = W.NewContext
        W.App.siConfig.setConfig("employee.timeclock.night_hours_enabled", "True")
        W.App.siConfig.setConfig("employee.timeclock.night_hours_start", "18")
        W.App.siConfig.setConfig("employee.timeclock.overtime_hours_enabled", "True")
        Dim tc As New Emp_Timeclock
        tc.Init(ddx)
        Dim emp = Employees.forCode(ddx, "night1", "Nia")
        emp.worknormal = 100 : emp.pay_night_normal = 120 : emp.overnormal = 150
        ddx.Save(emp)
        tc.setEmployee(emp)
        tc.clock_in = New Date(2024, 5, 6, 16, 0, 45)
        tc.clock_out = New Date(2024, 5, 6, 22, 0, 10)
        Assert.Equal(4D, tc.nighthours_worked)
        Assert.Equal(2D, tc.hours_worked)
        ' 08:00 to 19:30: 11.5 hours, 1.5 at night; the 2.5 over nine come from night first.
        tc.clock_in = New Date(2024, 5, 6, 8, 0, 0)
        tc.clock_out = New Date(2024, 5, 6, 19, 30, 0)
        Assert.Equal(2.5D, tc.overtime_worked)
        Assert.Equal(0D, tc.nighthours_worked)
        Assert.Equal(9D, tc.hours_worked)
        ' Wednesday 16:00 to Thursday 03:00: the overtime lowers the night hours, and each hour is paid at its rate.
        tc.clock_in = New Date(2026, 12, 16, 16, 0, 0)
        tc.clock_out = New Date(2026, 12, 17, 3, 0, 0)
        Assert.Equal({2D, 7D, 2D}, {tc.hours_worked, tc.nighthours_worked, tc.overtime_worked})
        Assert.Equal(1340D, tc.payamount)
    End Sub
    <Fact>
    Public Sub AcbFile_TrailersCountHashAndBlockTheRecords()
        Dim f = gl_eft_batch_format_acb.Create()
        f.PACS_User_Code = "AB12"
        f.NominatedAccountNumber = 62000000001
        f.NominatedBranchCode = 250655
        f.NominatedAccountName = "Us"
        For i = 1 To 7
            f.Transactions.Add(New gl_eft_batch_format_acb.StandardTransactionRecord With {.HomingRecipientAccountNumber = 900000000000 + i, .HomingRecipientBranch = 250655,
                .Amount = 100.5D, .ActionDate = New Date(2024, 5, i), .HomingRecipientAccountName = "Client " & i, .ToAccountReference = "REF" & i})
        Next
        f.UpdateHeadersTrailers()
        ' 7 x 900 000 000 000 + 28 = 6 300 000 000 028, cut to its last 12 digits.
        Assert.Equal(300000000028L, f.UserTrailer.HashTotalofHomingAccountNumbers)
        Assert.Equal(7, f.Transactions.Last.UserSequenceNumber)
        Assert.Equal(7, f.UserTrailer.DebitRecordCount)
        Assert.Equal(703.5D, f.UserTrailer.TotalDebitValue)
        Assert.Equal(2, f.InstallationTrailer.BlockCount)
        Dim lines = f.Generate().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(11, lines.Length)
        Assert.All(lines, Sub(l) Assert.Equal(180, l.Length))
    End Sub
End Class
