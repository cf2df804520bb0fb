Imports AppCore
Imports melredor.Common
Imports melredor.Customer
Imports melredor.Employee
Imports melredor.GL
Imports Xunit

''' <summary>
''' A test database with what the customer, invoice, GL and payroll jobs read: a VAT tax system
''' (output and input 15 %, not applicable), the GL accounts the gl.acc.* settings point at, a
''' branch and a logged-in employee, reached through an application as the programs join it.
''' </summary>
Public Class SalesWorld
    Implements IDisposable

    Public ReadOnly Db As New TestDatabase
    Public ReadOnly App As AppClass
    Public VatOut, VatIn, VatNone As Integer
    Public AccBank, AccDebtors, AccVatIn, AccVatOut, AccSales, AccExpense, AccBadDebt, AccSalary, AccCos, AccStock As Integer
    Public GroupNo As Integer
    Public BranchNo, EmpNo As Integer

    Public Sub New()
        App = New AppClass("127.0.0.1", Db.Path)
        App.Start()
        Dim ddx = NewContext()
        ddx.runSQL("INSERT INTO C_TAX_SYSTEM (taxsystemno, description) VALUES (1, 'VAT')")
        ddx.runSQL("INSERT INTO C_CURRENCY (currencyno, description, iso_currency_code, base_roe, is_active) VALUES (1, 'Rand', 'ZAR', 1, 1)")
        VatOut = NewVat(ddx, "O", 15)
        VatIn = NewVat(ddx, "I", 15)
        VatNone = NewVat(ddx, "N", 0)
        For Each t In {({"IncOPSales", "I"}), ({"COS", "X"}), ({"ExpeOP", "X"}), ({"AssetCA", "A"}), ({"AssetAR", "A"}), ({"LiabC", "L"})}
            ddx.runSQL("INSERT INTO GLACCTYPE (acctype, description, accountingtype) VALUES (@t, @t, @a)", New With {.t = t(0), .a = t(1)})
        Next
        AccBank = NewAccount(ddx, "Bank", "AssetCA", VatNone)
        AccDebtors = NewAccount(ddx, "Debtors Control", "AssetAR", VatNone)
        AccVatIn = NewAccount(ddx, "VAT Input", "LiabC", VatNone)
        AccVatOut = NewAccount(ddx, "VAT Output", "LiabC", VatNone)
        AccSales = NewAccount(ddx, "Sales", "IncOPSales", VatOut)
        AccExpense = NewAccount(ddx, "Stationery", "ExpeOP", VatIn)
        AccBadDebt = NewAccount(ddx, "Bad Debts", "ExpeOP", VatOut)
        AccSalary = NewAccount(ddx, "Salaries", "ExpeOP", VatNone)
        AccCos = NewAccount(ddx, "Cost of Sales", "COS", VatNone)
        AccStock = NewAccount(ddx, "Inventory", "AssetCA", VatNone)
        Dim grp As New Stock.Stgroups With {.description = "General", .accountno_sales = AccSales, .accountno_cos = AccCos, .accountno_stock = AccStock}
        ddx.Save(grp)
        GroupNo = grp.groupno
        ddx.runSQL("INSERT INTO CRMASTER (creditorno, crcode, nametrading, aktief) VALUES (1, 'SUP1', 'Supplier One', 1)")

        Dim br As New C_Branches With {.branch_name = "Main", .warehouseno = 1}
        ddx.Save(br)
        BranchNo = br.branchno
        ddx.runSQL("INSERT INTO C_SECURITY_GROUP (secgroupno, description) VALUES (1, 'All')")
        Dim emp As New Employees
        emp.Init()
        emp.empcode = "boss"
        emp.firstname = "Bea"
        emp.securitygroupno = 1
        emp.branchno = BranchNo
        ddx.Save(emp)
        EmpNo = emp.empno
        App.UserLoggedInNo = EmpNo

        Dim cfg = App.siConfig
        cfg.setConfig("tax.system", "1")
        cfg.setConfig("app.currency.default", "1")
        cfg.setConfig("branch.default", BranchNo.ToString)
        cfg.setConfig("gl.acc.vat.input", AccVatIn.ToString)
        cfg.setConfig("gl.acc.vat.output", AccVatOut.ToString)
        cfg.setConfig("gl.acc.dbcontrol", AccDebtors.ToString)
        cfg.setConfig("gl.acc.cashcontrol", AccBank.ToString)
        cfg.setConfig("gl.acc.baddebt", AccBadDebt.ToString)
        cfg.setConfig("gl.acc.salary", AccSalary.ToString)
        cfg.setConfig("stock.newitem.stockgroup", GroupNo.ToString)
        cfg.setConfig("stock.newitem.supplier", "1")
        cfg.setConfig("stock.allow_negative", "True")
        cfg.setConfig("stock.newitem.vat.sale", VatOut.ToString)
        cfg.setConfig("stock.newitem.vat.purchase", VatIn.ToString)
    End Sub

    Private Function NewVat(ddx As MelreDorContext, ident As String, rate As Decimal) As Integer
        Dim v As New C_Vattable With {.taxsystemno = 1, .identification = ident, .vatkode = ident, .rate_per = rate, .description = ident & rate}
        ddx.Save(v)
        Return v.vatno
    End Function

    Private Function NewAccount(ddx As MelreDorContext, name As String, acctype As String, vatno As Integer) As Integer
        Dim a = Glaccount.forName(ddx, name, Nothing, acctype)
        a.vatdefaultno = vatno
        ddx.Save(a)
        Return a.accountno
    End Function

    Public Function NewContext() As MelreDorContext
        Return New MelreDorContext(App, App.getFirebirdConnectionStringBuilder.ToString)
    End Function

    Public Function NewCustomer(ddx As MelreDorContext, name As String) As Dbmaster
        Dim c As New Dbmaster
        c.Init(ddx)
        c.name = name
        c.genDbCode()
        ddx.Save(c)
        Return c
    End Function

    ''' <summary>Stock item of the general group, with one "Each" unit selling at priceInc.</summary>
    Public Function NewStockItem(ddx As MelreDorContext, code As String, priceInc As Decimal) As Stock.Stmaster
        Dim st As New Stock.Stmaster
        st.Init(ddx)
        st.stcode = code
        st.barcode = "BC" & code
        st.description1 = "Item " & code
        st.groupno = GroupNo
        st.supplierstno = "S" & code
        ddx.Save(st)
        Dim u = st.getPriceUnits(False)(0)
        u.pr1_inc = priceInc
        u.pr1_exc = Math.Round(priceInc / 1.15D, 2)
        ddx.Save(u)
        Return st
    End Function

    ''' <summary>Sum of debit less credit of the ledger lines of one audit number on one account.</summary>
    Public Function GLNet(ddx As MelreDorContext, auditno As Integer, accountno As Integer) As Decimal
        Return ddx.getSQLvalueDecimal("select coalesce(sum(debit-credit),0) from gldetail where auditno=@a and accountno=@acc", New With {.a = auditno, .acc = accountno}).GetValueOrDefault
    End Function

    ''' <summary>A processed customer journal: one line against the contra account.</summary>
    Public Function PostCustomerJournal(ddx As MelreDorContext, custno As Integer, debit As Decimal, credit As Decimal, contra As Integer, vatno As Integer, vatamount As Decimal, datum As Date) As Db_Journal
        Dim j As New Db_Journal
        j.Init(ddx)
        Dim l = j.addLine()
        l.customerno = custno
        l.glaccno = contra
        l.vattypeno = vatno
        l.transdate = datum
        l.debit = debit
        l.credit = credit
        l.vatamount = vatamount
        l.description = "journal"
        ddx.Save(j)
        j.Details.Save(ddx)
        j.Process(ddx)
        Return j
    End Function

    ''' <summary>The same against sales, without VAT.</summary>
    Public Function Journal(ddx As MelreDorContext, custno As Integer, debit As Decimal, credit As Decimal, datum As Date) As Db_Journal
        Return PostCustomerJournal(ddx, custno, debit, credit, AccSales, VatNone, 0, datum)
    End Function

    ''' <summary>A processed adjustment journal dated datum: a line per (account, debit, credit, VAT type).</summary>
    Public Function PostAJ(ddx As MelreDorContext, datum As Date, ParamArray lines As (acc As Integer, dr As Decimal, cr As Decimal, vat As Integer)()) As Gl_Adjustmentjournal
        Dim aj As New Gl_Adjustmentjournal
        aj.Init(ddx)
        For Each x In lines
            Dim l = aj.addLine()
            l.glaccno = x.acc
            l.vattypeno = x.vat
            l.gldate = datum
            If x.dr <> 0 Then l.debit = x.dr
            If x.cr <> 0 Then l.credit = x.cr
            l.description = "aj"
        Next
        aj.Process(ddx)
        Return aj
    End Function

    ''' <summary>The same, every line without VAT.</summary>
    Public Function PostAJ(ddx As MelreDorContext, datum As Date, ParamArray lines As (acc As Integer, dr As Decimal, cr As Decimal)()) As Gl_Adjustmentjournal
        Return PostAJ(ddx, datum, lines.Select(Function(x) (x.acc, x.dr, x.cr, VatNone)).ToArray)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Dispose()
    End Sub
End Class

Public Class CustomerInvoiceGLTests
    Implements IClassFixture(Of SalesWorld)

    Private ReadOnly W As SalesWorld

    Public Sub New(world As SalesWorld)
        W = world
    End Sub

    Private Function NewJournal(ddx As MelreDorContext) As Gl_Adjustmentjournal
        Dim aj As New Gl_Adjustmentjournal
        aj.Init(ddx)
        Return aj
    End Function

    Private Function AddLine(aj As Gl_Adjustmentjournal, accountno As Integer, debit As Decimal, credit As Decimal, vatno As Integer) As Gl_Adjustmentjournal_Detail
        Dim l = aj.addLine()
        l.glaccno = accountno
        l.vattypeno = vatno
        If debit <> 0 Then l.debit = debit
        If credit <> 0 Then l.credit = credit
        l.description = "test"
        Return l
    End Function

    <Fact>
    Public Sub Glaccount_ForName_FindsOrCreatesUnderItsParent()
        Dim ddx = W.NewContext
        Dim a = Glaccount.forName(ddx, "Archived Data Balances", Nothing)
        Assert.True(a.accountno > 0)
        Assert.Equal(a.accountno, Glaccount.forName(ddx, "archived data balances", Nothing).accountno)
        Dim child = Glaccount.forNameDelimCreate(ddx, "Archived Data Balances>Customers", ">"c)
        Assert.Equal(a.accountno, child.parentaccno)
        Assert.Equal("Archived Data Balances>Customers", W.NewContext.Load(Of Glaccount)(child.accountno).c_path)
    End Sub

    <Fact>
    Public Sub AdjustmentJournal_Process_PostsNetOfVatPerSequence_AndReverseRemovesIt()
        Dim ddx = W.NewContext
        Dim aj = NewJournal(ddx)
        AddLine(aj, W.AccExpense, 115, 0, W.VatIn)
        AddLine(aj, W.AccBank, 0, 115, W.VatNone)
        Dim second = AddLine(aj, W.AccSalary, 50, 0, W.VatNone)
        AddLine(aj, W.AccBank, 0, 50, W.VatNone)
        Assert.Equal(2, second.seq)
        ddx.Save(aj)
        aj.Detail.Save(ddx)

        aj.Process(ddx)

        Assert.True(aj.completed)
        Dim a1 = aj.Detail(0).auditno.Value
        Assert.NotEqual(a1, second.auditno.Value)
        Assert.Equal(100D, W.GLNet(ddx, a1, W.AccExpense))
        Assert.Equal(15D, W.GLNet(ddx, a1, W.AccVatIn))
        Assert.Equal(-115D, W.GLNet(ddx, a1, W.AccBank))
        Assert.Equal(-15D, ddx.getSQLvalueDecimal("select vatamount from gldetail where auditno=@a and accountno=@acc", New With {.a = a1, .acc = W.AccExpense}).Value)
        Assert.Throws(Of InvalidBizException)(Sub() aj.Process(ddx))

        aj.Reverse(ddx)
        Assert.False(aj.completed)
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from gldetail where docrefno=@n and module='AJ'", New With {.n = aj.ajno}).Value)
    End Sub

    <Fact>
    Public Sub AdjustmentJournal_Reverse_RefusesABankReconciledJournal()
        Dim ddx = W.NewContext
        Dim acc = Glaccount.forName(ddx, "Reconciled Cheque Account", Nothing, "AssetCA")
        ddx.runSQL("update glaccount set reconcilable = 1 where accountno=@a", New With {.a = acc.accountno})
        Dim aj = W.PostAJ(ddx, Date.Today, (acc.accountno, 80D, 0D), (W.AccExpense, 0D, 80D))
        ddx.runSQL("update gldetail set reconciled = 1 where auditno=@a and accountno=@acc", New With {.a = aj.Detail(0).auditno.Value, .acc = acc.accountno})
        Assert.Throws(Of InvalidBizException)(Sub() aj.Reverse(ddx))
        Assert.Equal(2, ddx.getSQLvalueInt("select count(*) from gldetail where docrefno=@n and module='AJ'", New With {.n = aj.ajno}).Value)
    End Sub

    <Fact>
    Public Sub AdjustmentJournal_Process_RefusesUnbalancedSequence()
        Dim ddx = W.NewContext
        Dim aj = NewJournal(ddx)
        AddLine(aj, W.AccExpense, 100, 0, W.VatNone)
        AddLine(aj, W.AccBank, 0, 60, W.VatNone)
        Dim ex = Assert.Throws(Of InvalidBizException)(Sub() aj.Process(ddx))
        Assert.Equal("Debits and credits do not match in sequence 1", ex.Message)
        Assert.False(aj.completed)
    End Sub

    <Fact>
    Public Sub CustomerJournal_Process_PostsControlCustomerVatAndContra()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Journal Customer")
        Dim j = W.PostCustomerJournal(ddx, c.custno, 0, 115, W.AccSales, W.VatOut, 15, Date.Today)
        Dim audit = ddx.getSQLvalueInt("select max(auditno) from dbdetail where custno=@c", New With {.c = c.custno}).Value
        Assert.Equal(-115D, W.GLNet(ddx, audit, W.AccDebtors))
        Assert.Equal(15D, W.GLNet(ddx, audit, W.AccVatOut))
        Assert.Equal(100D, W.GLNet(ddx, audit, W.AccSales))
        Assert.Equal(-115D, c.CalcBalance(ddx))
        Assert.Throws(Of InvalidBizException)(Sub() j.Process(ddx))
    End Sub

    <Fact>
    Public Sub CustomerJournal_CashReceiptWithSettlementDiscount_WritesTheTillTransaction()
        Dim ddx = W.NewContext
        W.App.siConfig.setConfig("gl.acc.customerdiscount", W.AccSalary.ToString)
        Dim c = W.NewCustomer(ddx, "Discount Payer")
        Dim j As New Db_Journal
        j.Init(ddx)
        Dim l = j.addLine()
        l.customerno = c.custno
        l.glaccno = W.AccBank
        l.vattypeno = W.VatNone
        l.transdate = Date.Today
        l.credit = 100
        l.settlement_discount_amt = 5
        l.description = "receipt"
        ddx.Save(j)
        j.Details.Save(ddx)
        j.Process(ddx)
        Assert.Equal(100D, ddx.getSQLvalueDecimal("select sum(amount_cash) from inv_till_transaction where auditno=@a", New With {.a = j.auditno}).GetValueOrDefault)
    End Sub

    <Fact>
    Public Sub AgeAnalysisAllRunner_PutsADebitInItsCalendarMonthBucket()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Aged Customer")
        Dim idle = W.NewCustomer(ddx, "Idle Customer")
        W.PostCustomerJournal(ddx, c.custno, 230, 0, W.AccSales, W.VatNone, 0, DateSerial(Date.Today.Year, Date.Today.Month - 2, 15))
        Dim runner As New AgeAnalysisAllRunner(Utils.DateLastDayOfMonth(Date.Today))
        runner.RunAsyncAndWait(ddx)
        Dim rows = runner.GetResult
        Dim r = rows.Single(Function(x) x.custno = c.custno)
        Assert.Equal(230D, r.b_total)
        Assert.Equal(230D, r.b_60)
        Assert.Equal(0D, r.b_0)
        Assert.Equal(230D, r.due)
        Assert.False(rows.Any(Function(x) x.custno = idle.custno))
    End Sub

    <Fact>
    Public Sub GLSummary_Reset_RebuildsDayAndMonthTotalsFromTheLedger()
        Dim ddx = W.NewContext
        Dim aj = NewJournal(ddx)
        AddLine(aj, W.AccSalary, 70, 0, W.VatNone)
        AddLine(aj, W.AccBank, 0, 70, W.VatNone)
        aj.Process(ddx)
        Dim summary As New GLSummary(True)
        summary.Run(ddx)
        Dim detail = ddx.getSQLvalueDecimal("select sum(debit-credit) from gldetail where accountno=@a", New With {.a = W.AccSalary}).Value
        Assert.Equal(detail, ddx.getSQLvalueDecimal("select sum(debit-credit) from gl_summary_day where accountno=@a", New With {.a = W.AccSalary}).Value)
        Assert.Equal(detail, ddx.getSQLvalueDecimal("select sum(debit-credit) from gl_summary_month where accountno=@a", New With {.a = W.AccSalary}).Value)
        Assert.False(GLSummary.HasPending(ddx))
    End Sub

    <Fact>
    Public Sub Employees_LoggedInUserAndCodeLookups()
        Dim ddx = W.NewContext
        Dim emp = ddx.Load(Of Employees)(ddx.Application.UserLoggedInNo)
        Assert.Equal("boss", emp.empcode)
        Assert.Equal(W.BranchNo, ddx.DefaultBranchNo)
        Assert.Equal(emp.empno, Employees.findByEmpCode(ddx, "BOSS").empno)
        Dim clerk = Employees.forCode(ddx, "clerk1", "Carl")
        Assert.True(clerk.empno > 0)
        Assert.Equal(clerk.empno, Employees.forCode(ddx, "clerk1", "Other").empno)
        Assert.Contains(Employees.ActiveEmployees(ddx), Function(e) e.empno = clerk.empno)
    End Sub

    <Fact>
    Public Sub RoundDownAndUpToSetting_UseTheConfiguredCents()
        Dim ddx = W.NewContext
        Assert.Equal(207.3D, RoundDownToSetting(ddx, 207.37D))
        Assert.Equal(207.4D, RoundUpToSetting(ddx, 207.31D))
        W.App.siConfig.setConfig("invoice.rounding.cents", "0")
        Try
            Assert.Equal(207.37D, RoundDownToSetting(ddx, 207.37D))
        Finally
            W.App.siConfig.setConfig("invoice.rounding.cents", "10")
        End Try
    End Sub
    <Fact>
    Public Sub ItemFinder_FindByScancode_TriesBarcodeThenCodeThenUniquePart()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "FINDME1", 10)
        Assert.Equal(st.stockno, ItemFinder.FindByScancode(ddx, "bcfindme1").stockno)
        Assert.Equal("FINDME1", ItemFinder.FindByScancode(ddx, "findme1").lookupcode)
        Assert.Equal(st.stockno, ItemFinder.FindByScancode(ddx, "NDME").stockno)
        Assert.Null(ItemFinder.FindByScancode(ddx, "NDME", False))
        Assert.Null(ItemFinder.FindByScancode(ddx, "nothing like it"))
    End Sub

    <Fact>
    Public Sub Invoice_CashSale_PostsBankSalesAndVat()
        Dim ddx = W.NewContext
        Dim st = W.NewStockItem(ddx, "SELL1", 115)
        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        Dim line = inv.addLine(st.stockno, Nothing)
        line.unitprice_inc = 115
        line.quantity = 2
        inv.Calc()
        Assert.Equal(230D, inv.due)
        inv.amount_cash = inv.due
        inv.Calc()
        inv.Process(ddx)
        Assert.True(inv.auditno > 0)
        Assert.Equal(230D, W.GLNet(ddx, inv.auditno, W.AccBank))
        Assert.Equal(-200D, W.GLNet(ddx, inv.auditno, W.AccSales))
        Assert.Equal(-30D, W.GLNet(ddx, inv.auditno, W.AccVatOut))
        Assert.Equal(0D, ddx.getSQLvalueDecimal("select sum(debit-credit) from gldetail where auditno=@a", New With {.a = inv.auditno}).Value)
        Assert.Throws(Of AppCore.Exceptions.InvalidException)(Sub() inv.Process(ddx))

        ' Credit note for one of the two items: sales and VAT reversed, refunded from the bank.
        Dim cn As New Invoice.Inv_Creditnote
        cn.InitForInvoice(ddx, inv.invoiceno)
        cn.Details(0).quantity = 1
        cn.Details(0).Calc()
        cn.Calc()
        Assert.Equal(115D, cn.totalinc)
        cn.amount_cash = cn.due
        cn.Process(ddx)
        Assert.True(cn.auditno > 0)
        Assert.Equal(100D, W.GLNet(ddx, cn.auditno, W.AccSales))
        Assert.Equal(15D, W.GLNet(ddx, cn.auditno, W.AccVatOut))
        Assert.Equal(0D, ddx.getSQLvalueDecimal("select sum(debit-credit) from gldetail where auditno=@a", New With {.a = cn.auditno}).Value)

        ' Cash-up without till cash-ups: the summary total is all cash to bank.
        Dim cu As New Invoice.Inv_Cashup_Main
        cu.Init(ddx, Date.Today, inv.tillno, W.BranchNo)
        cu.LoadSummary(ddx)
        cu.Update()
        Assert.Equal(ddx.getSQLvalueDecimal("select sum(total) from inv_till_transaction where tillno=@t and cashupno is null", New With {.t = inv.tillno}).Value, cu.total)
        Assert.Equal(cu.total, cu.CashTotal)
        Assert.Equal(0D, cu.TotalDiff)
    End Sub
    <Fact>
    Public Sub CashupTill_CountingCash_UpdatesTheTotal()
        Dim till As New Invoice.Inv_Cashup_Till
        till.cash_100_qty = 3
        Assert.Equal(300D, till.amount_cash)
        Assert.Equal(300D, till.total)
    End Sub
    <Fact>
    Public Sub SalesRules_AddTheActionItemPerTriggerAndCheckQuantities()
        Dim ddx = W.NewContext
        Dim trig = W.NewStockItem(ddx, "RULETRIG", 50)
        Dim gift = W.NewStockItem(ddx, "RULEGIFT", 5)
        Dim rule As New Invoice.Inv_Rule
        rule.Init(ddx)
        rule.name = "Gift with trigger"
        Dim req = New Invoice.Inv_Rule_Req With {.stockno = trig.stockno}
        rule.Requirements.Add(req)
        Dim act = New Invoice.Inv_Rule_Action With {.add_stockno = gift.stockno, .line_quantity = 1, .line_discount_perc = 100}
        rule.Actions.Add(act)
        Dim chk = New Invoice.Inv_Rule_Check With {.stockno = trig.stockno, .rule_type = Invoice.Inv_Rule_Check.CheckTypes.MUL_QTY, .quantity = 2}
        rule.Checks.Add(chk)
        ddx.Save(rule)

        Dim inv As New Invoice.Inv_Invoice
        inv.Init(ddx)
        Dim tl = inv.addLine(trig.stockno, Nothing)
        Dim giftLines = Function() inv.Details.Where(Function(d) d.stockno = gift.stockno).ToList
        Assert.Single(giftLines())
        Assert.Equal(1D, giftLines()(0).quantity)
        Assert.Equal(100D, giftLines()(0).discount_perc)

        tl.quantity = 3
        inv.CheckRules()
        Assert.Equal(3D, giftLines().Single.quantity)
        Assert.False(inv.isValid())
        Assert.Equal("Gift with trigger: Not Multiple Of 2", inv.Error)

        inv.Details.DeleteItem(ddx, tl)
        inv.CheckRules()
        Assert.Empty(giftLines())
    End Sub

    <Fact>
    Public Sub LinkedAllocation_LinksCreditsToOpenDebitsOldestFirst()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Linked Customer")
        c.allocation_type = CustomerAllocationTypes.Linked
        c.isautoreconcile = False
        ddx.Save(c)
        W.PostCustomerJournal(ddx, c.custno, 100, 0, W.AccSales, W.VatNone, 0, Date.Today.AddDays(-20))
        W.PostCustomerJournal(ddx, c.custno, 40, 0, W.AccSales, W.VatNone, 0, Date.Today.AddDays(-10))
        W.PostCustomerJournal(ddx, c.custno, 0, 50, W.AccSales, W.VatNone, 0, Date.Today.AddDays(-5))
        W.PostCustomerJournal(ddx, c.custno, 0, 80, W.AccSales, W.VatNone, 0, Date.Today)

        c.AutoAllocate(ddx)

        Dim allocs = ddx.getSQLScalarValues(Of Decimal)("select allocations from dbdetail where custno=@c and debit > 0 order by dbdate", New With {.c = c.custno})
        Assert.Equal({100D, 30D}, allocs.ToArray)
        Assert.Equal(3, ddx.getSQLvalueInt("select count(*) from dbdetaillinkedallocation where custno=@c", New With {.c = c.custno}).Value)
        Assert.Equal(0D, Dbmaster.CalcAllocationBalance(ddx, c.custno))
        ' A second run finds nothing left to link.
        c.AutoAllocate(ddx)
        Assert.Equal(3, ddx.getSQLvalueInt("select count(*) from dbdetaillinkedallocation where custno=@c", New With {.c = c.custno}).Value)
    End Sub

    <Fact>
    Public Sub LoyaltyCard_MovesUpToTheHighestThresholdReached()
        Dim ddx = W.NewContext
        Dim basic As New Db_Loyaltycard_Type With {.cardname = "Basic", .threshold_invoicecount = 0}
        Dim silver As New Db_Loyaltycard_Type With {.cardname = "Silver", .threshold_invoicecount = 1}
        Dim gold As New Db_Loyaltycard_Type With {.cardname = "Gold", .threshold_invoicecount = 5}
        ddx.Save(basic) : ddx.Save(silver) : ddx.Save(gold)
        Dim c = W.NewCustomer(ddx, "Loyal Customer")
        c.loyaltycard_typeno = basic.loyaltycard_typeno
        c.UpdateLoyaltyCardByThreshold(ddx)
        Assert.Equal(basic.loyaltycard_typeno, c.loyaltycard_typeno)

        ddx.runSQL("INSERT INTO INV_INVOICE (invoiceno, custno, invoicedate) VALUES (900001, @c, CURRENT_DATE)", New With {.c = c.custno})
        c.UpdateLoyaltyCardByThreshold(ddx)
        Assert.Equal(silver.loyaltycard_typeno, c.loyaltycard_typeno)
    End Sub

    <Fact>
    Public Sub FuzzyFindExisting_RanksTheClosestCustomerFirst()
        Dim ddx = W.NewContext
        W.NewCustomer(ddx, "Fuzz Trading Holdings")
        W.NewCustomer(ddx, "Fuzz Trading")
        W.NewCustomer(ddx, "Other Name")
        Dim probe As New Dbmaster With {.name = "Fuzz Tradin", .dbcode = "FUZZ"}
        Dim contact As New Dbcontactdetail With {.cellno = "0000000000", .emailaddress = "nobody@example.invalid"}
        Dim res = DbMasterExtended.FuzzyFindExisting(ddx, probe, contact)
        Assert.True(res.Found)
        Assert.Equal({"Fuzz Trading", "Fuzz Trading Holdings"}, res.Matches.Select(Function(m) m.name).ToArray)
    End Sub
    <Fact>
    Public Sub WriteOffAmount_PostsBadDebtNetOfVat_AndRefusesMoreThanTheBalance()
        Dim ddx = W.NewContext
        Dim c = W.NewCustomer(ddx, "Bad Payer")
        W.PostCustomerJournal(ddx, c.custno, 230, 0, W.AccSales, W.VatNone, 0, Date.Today)
        Assert.Throws(Of InvalidBizException)(Function() DbMasterExtended.WriteOffAmount(ddx, c.custno, 300, Date.Today))
        Dim j = DbMasterExtended.WriteOffAmount(ddx, c.custno, 115, Date.Today)
        Assert.True(j.completed)
        Dim audit = ddx.getSQLvalueInt("select max(auditno) from dbdetail where custno=@c", New With {.c = c.custno}).Value
        Assert.Equal(100D, W.GLNet(ddx, audit, W.AccBadDebt))
        Assert.Equal(15D, W.GLNet(ddx, audit, W.AccVatOut))
        Assert.Equal(115D, W.NewContext.Load(Of Dbmaster)(c.custno).CalcBalance(ddx))
    End Sub
    <Fact>
    Public Sub IdNumberAndTaxYearRules()
        Assert.True(Dbmaster.IsValidSouthAfricaIDNumber("8001015009087"))
        Assert.False(Dbmaster.IsValidSouthAfricaIDNumber("8001015009088"))
        Assert.False(Dbmaster.IsValidSouthAfricaIDNumber("800101500908"))
        Assert.False(Dbmaster.VerifyLuhn("80-01"))
        Assert.Equal(New Date(1980, 1, 1), Dbmaster.ExtractBirthDateFromSouthAfricaIDNumber("8001015009087"))
        Assert.Equal(2025, Emp_Payslip.TaxYearFromDate(New Date(2024, 3, 15)))
        Assert.Equal(2024, Emp_Payslip.TaxYearFromDate(New Date(2024, 2, 28)))
    End Sub
End Class
