Imports melredor.Employee
Imports melredor.GL
Imports melredor.Supplier
Imports Xunit

''' <summary>
''' Loans, leave and supplier statement reconciliation, on the SalesWorld fixture.
''' </summary>
Public Class LedgerJobsTests
    Implements IClassFixture(Of SalesWorld)

    Private ReadOnly W As SalesWorld

    Public Sub New(world As SalesWorld)
        W = world
        melredor.Main.StartUp(W.App)
    End Sub

    Private Function Account(ddx As MelreDorContext, name As String, acctype As String) As Integer
        Dim a = Glaccount.forName(ddx, name, Nothing, acctype)
        a.vatdefaultno = W.VatNone
        ddx.Save(a)
        Return a.accountno
    End Function

    <Fact>
    Public Sub Loan_NextInstalment_InterestAndPrincipalPostedAsAdjustmentJournal()
        ' 12 000 at 12 % a year over 12 months: a month's interest is 120 and the annuity
        ' 1 066.19, so 946.19 of it pays off principal.
        Dim ddx = W.NewContext
        Dim loanAcc = Account(ddx, "Vehicle Loan", "LiabC")
        Dim intAcc = Account(ddx, "Interest Paid", "ExpeOP")
        Dim loan As New Gl_Loan
        loan.Init(ddx)
        loan.description = "Vehicle"
        loan.begin_date = New Date(2024, 1, 1)
        loan.interest_rate_pa = 12
        loan.term_months = 12
        loan.loan_accountno = loanAcc
        loan.interest_accountno = intAcc
        loan.payment_accountno = W.AccBank
        Dim advance As New Gl_Loan_Detail
        advance.Init(ddx)
        advance.setLoan(loan)
        advance.datum = loan.begin_date
        advance.principal_amount = 12000
        loan.ProcessPost(ddx, advance)
        Assert.Equal(12000D, W.GLNet(ddx, advance.auditno.Value, W.AccBank))

        Dim p = loan.GenerateNextPost()
        Assert.Equal(120D, p.interest_amount)
        Assert.Equal(-946.19D, p.principal_amount)
        Assert.Equal(-1066.19D, p.payment_amount)
        loan.ProcessPost(ddx, p)
        Assert.Equal(120D, W.GLNet(ddx, p.auditno.Value, intAcc))
        Assert.Equal(946.19D, W.GLNet(ddx, p.auditno.Value, loanAcc))
        Assert.Equal(-1066.19D, W.GLNet(ddx, p.auditno.Value, W.AccBank))
        Assert.Equal(11053.81D, loan.Balance)
        Assert.Equal(New Date(2024, 2, 1), loan.GenerateNextPost().datum.Value)
    End Sub

    <Fact>
    Public Sub Leave_DaysFromTheDates_LoadedByRange_BalanceIsGrantedLessTaken()
        Dim ddx = W.NewContext
        Dim emp = Employees.forCode(ddx, "leave1", "Lee")
        emp.Leave.Load(ddx)
        Dim granted = emp.Leave.AddNew
        granted.leavefrom = New Date(2024, 1, 1)
        granted.leavetaken = -15
        Dim taken = emp.Leave.AddNew
        taken.leavefrom = New Date(2024, 3, 4)
        taken.leaveto = New Date(2024, 3, 8)
        Assert.Equal(5D, taken.leavetaken)
        emp.SickLeave.Load(ddx)
        Dim sick = emp.SickLeave.AddNew
        sick.sickfrom = New Date(2024, 3, 11)
        sick.sickto = New Date(2024, 3, 12)
        Assert.Equal(2D, sick.sickdays)
        emp.LeaveUnpaid.Load(ddx)
        Dim unpaid = emp.LeaveUnpaid.AddNew
        unpaid.leavefrom = New Date(2024, 3, 13)
        unpaid.leaveto = New Date(2024, 3, 13)
        Assert.Equal(1D, unpaid.leavetaken)
        emp.Leave.Save(ddx)
        emp.SickLeave.Save(ddx)
        emp.LeaveUnpaid.Save(ddx)

        Dim again = W.NewContext.Load(Of Employees)(emp.empno)
        Dim march = New Date(2024, 3, 1)
        again.Leave.LoadDateRange(ddx, march, march.AddMonths(1).AddDays(-1))
        Assert.Equal(5D, Assert.Single(again.Leave).leavetaken)
        again.SickLeave.LoadDateRange(ddx, march, march.AddMonths(1).AddDays(-1))
        Assert.Equal(2D, Assert.Single(again.SickLeave).sickdays)
        again.LeaveUnpaid.LoadDateRange(ddx, march, march.AddMonths(1).AddDays(-1))
        Assert.Equal(1D, Assert.Single(again.LeaveUnpaid).leavetaken)
        Assert.Equal(10D, W.NewContext.Load(Of Employees)(emp.empno).LeaveDaysBalance)
    End Sub

    <Fact>
    Public Sub SupplierRecon_PaysTheStatementLessInvoicesNotDue_AndJournalsTheDiscount()
        ' Statement 150: the 100 invoice agreed, the 50 one not due now, so 100 is payable.
        Dim ddx = W.NewContext
        W.App.siConfig.setConfig("gl.acc.crcontrol", Account(ddx, "Creditors Control", "LiabC").ToString)
        Dim discAcc = Account(ddx, "Discount Received", "IncOPSales")
        ' The world's own supplier (number 1, put in by SQL).
        Dim sup = ddx.Load(Of Crmaster)(1)
        ddx.Save(New Cr_Discount With {.supplierno = sup.creditorno, .description = "Settlement", .discount_percentage = 2, .glaccountno = discAcc})
        For Each amt In {100D, 50D}
            Dim j As New Cr_Journal
            j.Init(ddx)
            Dim l = j.addLine()
            l.supplierno = sup.creditorno
            l.glaccno = W.AccSalary
            l.credit = amt
            j.Process(ddx)
        Next
        ddx.runSQL("update crdetail set crrekonno = @r where creditorno = @s and credit = 100", New With {.r = Crrecondescriptions.Reconciled, .s = sup.creditorno})
        ddx.runSQL("update crdetail set crrekonno = @r where creditorno = @s and credit = 50", New With {.r = Crrecondescriptions.Minus_invoices_not_due_now, .s = sup.creditorno})
        sup = ddx.Load(Of Crmaster)(sup.creditorno)
        sup.statementbalance = 150
        sup.statement_date = Date.Today
        ddx.Save(sup)

        Assert.False(Cr_Recon.ExistingRecon(ddx, sup))
        Dim recon = Cr_Recon.Create(ddx, sup)
        Assert.Equal(100D, recon.amount_payable)
        Assert.True(Cr_Recon.ExistingRecon(ddx, sup))
        Assert.Equal(1, CInt(ddx.getSQLvalueInt("select count(*) from crdetail where creditorno = @s and recon_complete = 1", New With {.s = sup.creditorno})))

        Dim discounts = Cr_Rekon_Discount.ForCompletedRecon(ddx, recon.cr_reconno)
        Assert.Single(discounts).discount_amount = 2
        Cr_Rekon_Discount.ProcessDiscounts(ddx, sup.creditorno, discounts, Date.Today)
        Assert.True(Cr_Rekon_Discount.ForCompletedRecon(ddx, recon.cr_reconno)(0).IsProcessed)

        recon.Pay(ddx, W.AccBank, Date.Today)
        Assert.True(ddx.Load(Of Cr_Recon)(recon.cr_reconno).is_paid)
        Assert.Equal(-100D, W.GLNet(ddx, recon.auditno.Value, W.AccBank))
        Assert.Equal(48D, Crmaster.BalanceAtDate(ddx, sup.creditorno))
        Assert.Throws(Of InvalidBizException)(Sub() Cr_Recon.Delete(ddx, recon.cr_reconno))
        Dim note As New SupplierAdviceNote(ddx, sup.creditorno, recon.cr_reconno)
        Assert.Equal(100D, Assert.Single(note.Reconciled).credit)
        Assert.Equal(50D, Assert.Single(note.Detail).Amount)
    End Sub
End Class
