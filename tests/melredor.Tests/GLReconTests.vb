Imports melredor.Common
Imports melredor.GL
Imports Xunit

''' <summary>
''' The VAT return, the VAT rate change and the bank reconciliation.
''' </summary>
Public Class GLReconTests
    Implements IClassFixture(Of SalesWorld)

    Private ReadOnly W As SalesWorld

    Public Sub New(world As SalesWorld)
        W = world
    End Sub

    <Fact>
    Public Sub VatReturn_PayableStampsTheLedgerAndTransfersToControl()
        Dim ddx = W.NewContext
        ddx.runSQL("INSERT INTO C_COUNTRY (countryno, countryname, isocode2) VALUES (1, 'South Africa', 'ZA')")
        ddx.runSQL("UPDATE C_TAX_SYSTEM SET countryno = 1 WHERE taxsystemno = 1")
        Dim control = Glaccount.forName(ddx, "VAT Control", Nothing, "LiabC").accountno
        W.App.siConfig.setConfig("gl.acc.vat.control", control.ToString)
        ' A period with nothing to reconcile is refused and leaves no return behind.
        Dim empty As New Gl_Vatrekon
        empty.InitCurrent(ddx, New Date(2019, 1, 1), New Date(2019, 1, 31), Nothing)
        Assert.Throws(Of Exception)(Sub() empty.Process(ddx))
        Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from gl_vatrekon").Value)
        Dim d = New Date(2019, 2, 15)
        Dim sale = W.PostAJ(ddx, d, (W.AccBank, 1150D, 0D, W.VatNone), (W.AccSales, 0D, 1150D, W.VatOut))
        Dim buy = W.PostAJ(ddx, d, (W.AccExpense, 460D, 0D, W.VatIn), (W.AccBank, 0D, 460D, W.VatNone))
        ' A deferred sale is left out of the return and stays unreconciled.
        Dim later = W.PostAJ(ddx, d, (W.AccBank, 575D, 0D, W.VatNone), (W.AccSales, 0D, 575D, W.VatOut))
        ddx.Save(New Gl_Vat_Deferred With {.auditno = later.Detail(0).auditno})
        Call New GLSummary(True).Run(ddx)

        Dim rk As New Gl_Vatrekon
        rk.InitCurrent(ddx, New Date(2019, 2, 1), New Date(2019, 2, 28), Nothing)
        rk.FillSouthAfricaData(ddx)
        Assert.Equal(1150D, rk.stdraterc)
        Assert.Equal(150D, rk.TotalOutput)
        Assert.Equal(60D, rk.TotalInput)
        Assert.Equal(90D, rk.Payable)
        rk.Process(ddx)

        Dim audits = {sale.Detail(0).auditno.Value, buy.Detail(0).auditno.Value}
        For Each a In audits
            Assert.Equal(0, ddx.getSQLvalueInt("select count(*) from gldetail where auditno=@a and vatno is not null and vatrekonno is distinct from @r", New With {.a = a, .r = rk.vatrekonno}).Value)
        Next
        Assert.Equal(2, ddx.getSQLvalueInt("select count(*) from gldetail where auditno=@a and vatno is not null and vatrekonno is null", New With {.a = later.Detail(0).auditno}).Value)
        Assert.Throws(Of InvalidBizException)(Sub() sale.Reverse(ddx))
        Call New GLSummary(False).Run(ddx)
        rk.GoPrevious(ddx)
        Assert.Equal(-60D, rk.Summary.Single(Function(r) r.vatno = W.VatIn).sumvatamount)

        Dim tr = rk.CreateTransfer(ddx)
        tr.Process(ddx)
        ' Input and output each balance in a sequence of their own against the control account.
        Dim net = Function(acc As Integer) ddx.getSQLvalueDecimal("select sum(debit-credit) from gldetail where module='AJ' and docrefno=@j and accountno=@acc", New With {.j = tr.ajno, .acc = acc}).Value
        Assert.Equal(-60D, net(W.AccVatIn))
        Assert.Equal(150D, net(W.AccVatOut))
        Assert.Equal(-90D, net(control))
    End Sub

    <Fact>
    Public Sub VatReturn_ForOneBranch_SubtractsOnlyThatBranchsDeferredEntries()
        Dim ddx = W.NewContext
        Dim other As New C_Branches With {.branch_name = "VAT other", .warehouseno = 1}
        ddx.Save(other)
        Dim d = New Date(2030, 5, 10)
        W.PostAJ(ddx, d, (W.AccBank, 1150D, 0D, W.VatNone), (W.AccSales, 0D, 1150D, W.VatOut))
        ' A deferred sale of the other branch has no part in this branch's return.
        Dim elsewhere = W.PostAJ(ddx, d, (W.AccBank, 575D, 0D, W.VatNone), (W.AccSales, 0D, 575D, W.VatOut))
        ddx.runSQL("update gldetail set branchno = @b where module = 'AJ' and docrefno = @j", New With {.b = other.branchno, .j = elsewhere.ajno})
        ddx.Save(New Gl_Vat_Deferred With {.auditno = elsewhere.Detail(0).auditno})
        Call New GLSummary(True).Run(ddx)

        Dim rk As New Gl_Vatrekon
        rk.InitCurrent(ddx, New Date(2030, 5, 1), New Date(2030, 5, 31), W.BranchNo)
        Dim sales = ddx.getSQLvalueDecimal("select sum(credit - debit) from gldetail where vatno = @v and vatrekonno is null and branchno = @b and auditno not in (select auditno from gl_vat_deferred)", New With {.v = W.VatOut, .b = W.BranchNo}).Value
        Assert.Equal(sales, rk.Summary.Single(Function(r) r.vatno = W.VatOut).turnover)
    End Sub

    <Fact>
    Public Sub VatChanger_MovesTheRatesAndRecalculatesPricesAndOpenQuotes()
        Dim ddx = W.NewContext
        ' A tax system of its own at 14 %, so the world's 15 % codes stay as they are.
        ddx.runSQL("INSERT INTO C_TAX_SYSTEM (taxsystemno, description) VALUES (2, 'VAT 14')")
        Dim out14 As New C_Vattable With {.taxsystemno = 2, .identification = "O", .vatkode = "O", .rate_per = 14, .description = "Sales 14"}
        ddx.Save(out14)
        Dim st = W.NewStockItem(ddx, "VATCHG1", 114)
        st.vatnosales = out14.vatno
        st.use_group_pricing = False
        ddx.Save(st)
        Dim u = W.NewContext.Load(Of Stock.Stmaster)(st.stockno).getPriceUnits(False)(0)
        u.pricetype = "F" : u.inc_or_exc = "I" : u.pr1_exc = 100 : u.pr1_inc = 114
        ddx.Save(u)

        Dim qt As New Quote.Quote
        qt.Init(ddx)
        qt.taxsystemno = 2
        Dim ql As New Quote.Quotedetail
        ql.setQuote(qt)
        ql.Init(ddx, st.stockno, Nothing)
        qt.Details.Add(ql)
        ql.vattypeno = out14.vatno
        ql.unitprice_exc = 100
        qt.Calc()
        ddx.Save(qt)
        qt.Details.Save(ddx)
        Assert.Equal(114D, qt.total_inc)

        ' Without KeepTotals the inclusive figures follow the new rate from the exclusive ones.
        Dim vc As New VatChanger With {.TaxSystemNo = 2, .RateFrom = 14, .RateTo = 15, .KeepTotals = False}
        vc.Run(W.NewContext)

        Dim chk = W.NewContext
        Assert.Equal(15D, chk.Load(Of C_Vattable)(out14.vatno).rate_per)
        Assert.Equal(14D, chk.getSQLvalueDecimal("select rate_per from c_vattable where taxsystemno=2 and vatkode='O14'").Value)
        Assert.Equal(115D, chk.Load(Of Quote.Quote)(qt.quoteno).total_inc)
        Dim u2 = chk.Load(Of Stock.Stock_Unit_Price)(u.priceno)
        Assert.Equal(115D, u2.pr1_inc)
        Assert.Equal("I", u2.inc_or_exc)
    End Sub

    <Fact>
    Public Sub BankStatement_OfxLinesArePostedByRuleOrMatchedToTheLedger()
        Dim ddx = W.NewContext
        Dim fn = IO.Path.GetTempFileName
        IO.File.WriteAllText(fn, String.Join(vbLf,
            "OFXHEADER:100", "DATA:OFXSGML VERSION:102", "", "<OFX><BANKMSGSRSV1><STMTTRNRS><STMTRS><CURDEF>ZAR",
            "<BANKACCTFROM><BANKID>250655<ACCTID>62000000001<ACCTTYPE></ACCTTYPE></BANKACCTFROM>",
            "<BANKTRANLIST><DTSTART>20240501<DTEND>20240531",
            "<STMTTRN><TRNTYPE>DEBIT<DTPOSTED>20240503<TRNAMT>-57.50<FITID>F1<NAME>MONTHLY BANK SERVICE FEE</STMTTRN>",
            "<STMTTRN><TRNTYPE>CREDIT<DTPOSTED>20240506<TRNAMT>230.00<FITID>F2<NAME>SMITH & SONS</STMTTRN>",
            "</BANKTRANLIST></STMTRS></STMTTRNRS></BANKMSGSRSV1></OFX>"))
        Dim doc = Gl_Bank.ImportFixUpOFXfile(fn)
        IO.File.Delete(fn)
        Assert.Equal("UNKNOWN", doc.Account.AccountType)
        Assert.Equal("SMITH & SONS", doc.Transactions(1).Name)

        Dim bank As New Gl_Bank
        bank.Init(ddx)
        bank.name = "Current"
        bank.glaccountno = W.AccBank
        ddx.Save(bank)
        Dim rule As New Gl_Bank_Matchrule
        rule.Init(ddx)
        rule.match_description = "bank fee"
        rule.glaccountno = W.AccExpense
        rule.description = "Bank charges"
        ddx.Save(rule)
        ' The ledger already holds the customer's deposit of 230 on the statement date.
        Dim dep = W.PostAJ(ddx, New Date(2024, 5, 6), (W.AccBank, 230D, 0D, W.VatNone), (W.AccSales, 0D, 230D, W.VatNone))

        Dim lines As New List(Of Gl_Bank_Transaction)
        For Each t In doc.Transactions
            Dim bt As New Gl_Bank_Transaction With {.datum = t.Date, .amount = t.Amount, .description = t.Name, .transactionid = t.TransactionID}
            bt.setBank(bank)
            ddx.Save(bt)
            bt.AutoPost(ddx)
            Assert.True(bt.Reconciled)
            lines.Add(bt)
        Next

        Dim fee = lines(0).Details.Single
        Assert.Equal("Bank charges", fee.description)
        Assert.Equal(-57.5D, W.GLNet(ddx, fee.match_auditno.Value, W.AccBank))
        Assert.Equal(50D, W.GLNet(ddx, fee.match_auditno.Value, W.AccExpense))
        Assert.Equal(7.5D, W.GLNet(ddx, fee.match_auditno.Value, W.AccVatIn))
        Dim deposit = lines(1).Details.Single
        Assert.Null(deposit.match_auditno)
        Assert.Equal(dep.Detail(0).auditno, deposit.existing_auditno)
        Assert.Equal(1, ddx.getSQLvalueInt("select reconciled from gldetail where detailno=@d", New With {.d = deposit.existing_gldetailno}).Value)

        ' Without the rule the payee is found again in the bank's posted history.
        ddx.Delete(rule)
        Dim later As New Gl_Bank_Transaction With {.datum = New Date(2024, 6, 3), .amount = -69, .description = "MONTHLY BANK SERVICE FEES"}
        later.setBank(bank)
        ddx.Save(later)
        later.AutoPost(ddx)
        Assert.True(later.Reconciled)
        Assert.Equal("MONTHLY BANK SERVICE FEES", later.Details.Single.description)
        Assert.Equal(9D, W.GLNet(ddx, later.Details.Single.match_auditno.Value, W.AccVatIn))

        ' Reversing the posted fee line takes its posting off the ledger with it.
        lines(0).ReverseAndDeleteDetail(ddx)
        Assert.Empty(lines(0).Details)
        Assert.Equal(0D, W.GLNet(ddx, fee.match_auditno.Value, W.AccBank))
    End Sub
End Class
