' Imports a Pastel general-ledger chart of accounts. Run maps financial categories to account
' types and re-sorts those types. It then passes every ACCMAS row to Import and the ACCPRMGL row
' to a handler that sets the control and default posting accounts. Import creates or reuses a
' Glaccount per row, records the Pastel-number-to-local-id mapping and, depending on the importer
' options, posts opening or per-period balances as adjustment journal lines. Journals are shared
' per date through newAJLine and the _Ajournals cache. After delivery, Run removes control-account
' lines when customer or supplier options are set, balances each journal against the
' import.balances account and runs account maintenance.
Imports MelreDor.GL
Imports MelreDor.Common
Imports MelreDor

Public Class PastelPartnerGLAccount
    Inherits PastelPartnerBase

    Private _Name As String
    Overrides Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Period sets read in Run from the shared objects "lastyear" and "thisyear"; Import uses the
    ''' End dates of their periods 1 to 12 as posting dates, so Run fills them before any ACCMAS row
    ''' is delivered.
    ''' </summary>
    Private _accperiodsLastYear As AccountingPeriods
    Private _accperiodsThisYear As AccountingPeriods

    ''' <summary>
    ''' Maps a Pastel financial category number to a Glacctype key and is filled in Run; a category
    ''' missing from it leaves the account's type as it was.
    ''' </summary>
    Private atm As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' One adjustment journal per posting date, created on demand by newAJLine and finalised at the
    ''' end of Run by removing control lines and adding a balancing line.
    ''' </summary>
    Private _Ajournals As New Dictionary(Of Date, Gl_Adjustmentjournal)
    ''' <summary>
    ''' Sets the step label that the base class exposes through Name.
    ''' </summary>
    Sub New()
        Name = "GL Account"
    End Sub

    'GL account
    Public NotInheritable Class ACCMAS
        Public FinancialCategory As Integer
        Public Number As String 'file key
        Public Description As String
        Public Category As Integer
        Public LinkCode As String
        ''' <summary>
        ''' Zero marks a leaf account; Import posts balance journal lines only for leaf accounts.
        ''' </summary>
        Public NumberSubAccs As Integer

        Public BalanceThis1 As Decimal 'Incl Current Balance
        Public BalanceThis2 As Decimal 'Incl Current Balance
        Public BalanceThis3 As Decimal 'Incl Current Balance
        Public BalanceThis4 As Decimal 'Incl Current Balance
        Public BalanceThis5 As Decimal 'Incl Current Balance
        Public BalanceThis6 As Decimal 'Incl Current Balance
        Public BalanceThis7 As Decimal 'Incl Current Balance
        Public BalanceThis8 As Decimal 'Incl Current Balance
        Public BalanceThis9 As Decimal 'Incl Current Balance
        Public BalanceThis10 As Decimal 'Incl Current Balance
        Public BalanceThis11 As Decimal 'Incl Current Balance
        Public BalanceThis12 As Decimal 'Incl Current Balance
        Public BalanceThis13 As Decimal 'Incl Current Balance
        Public BalanceLast1 As Decimal 'Incl Current Balance
        Public BalanceLast2 As Decimal 'Incl Current Balance
        Public BalanceLast3 As Decimal 'Incl Current Balance
        Public BalanceLast4 As Decimal 'Incl Current Balance
        Public BalanceLast5 As Decimal 'Incl Current Balance
        Public BalanceLast6 As Decimal 'Incl Current Balance
        Public BalanceLast7 As Decimal 'Incl Current Balance
        Public BalanceLast8 As Decimal 'Incl Current Balance
        Public BalanceLast9 As Decimal 'Incl Current Balance
        Public BalanceLast10 As Decimal 'Incl Current Balance
        Public BalanceLast11 As Decimal 'Incl Current Balance
        Public BalanceLast12 As Decimal 'Incl Current Balance
        Public BalanceLast13 As Decimal 'Incl Current Balance

        Public BudgetThisyear1 As Decimal 'Incl expense
        Public BudgetThisyear2 As Decimal 'Incl expense
        Public BudgetThisyear3 As Decimal 'Incl expense
        Public BudgetThisyear4 As Decimal 'Incl expense
        Public BudgetThisyear5 As Decimal 'Incl expense
        Public BudgetThisyear6 As Decimal 'Incl expense
        Public BudgetThisyear7 As Decimal 'Incl expense
        Public BudgetThisyear8 As Decimal 'Incl expense
        Public BudgetThisyear9 As Decimal 'Incl expense
        Public BudgetThisyear10 As Decimal 'Incl expense
        Public BudgetThisyear11 As Decimal 'Incl expense
        Public BudgetThisyear12 As Decimal 'Incl expense
        Public BudgetThisyear13 As Decimal 'Incl expense

        Public BudgetNextyear1 As Decimal 'Incl expense
        Public BudgetNextyear2 As Decimal 'Incl expense
        Public BudgetNextyear3 As Decimal 'Incl expense
        Public BudgetNextyear4 As Decimal 'Incl expense
        Public BudgetNextyear5 As Decimal 'Incl expense
        Public BudgetNextyear6 As Decimal 'Incl expense
        Public BudgetNextyear7 As Decimal 'Incl expense
        Public BudgetNextyear8 As Decimal 'Incl expense
        Public BudgetNextyear9 As Decimal 'Incl expense
        Public BudgetNextyear10 As Decimal 'Incl expense
        Public BudgetNextyear11 As Decimal 'Incl expense
        Public BudgetNextyear12 As Decimal 'Incl expense
        Public BudgetNextyear13 As Decimal 'Incl expense

        Public BudgetLastYear1 As Decimal 'Incl expense
        Public BudgetLastYear2 As Decimal 'Incl expense
        Public BudgetLastYear3 As Decimal 'Incl expense
        Public BudgetLastYear4 As Decimal 'Incl expense
        Public BudgetLastYear5 As Decimal 'Incl expense
        Public BudgetLastYear6 As Decimal 'Incl expense
        Public BudgetLastYear7 As Decimal 'Incl expense
        Public BudgetLastYear8 As Decimal 'Incl expense
        Public BudgetLastYear9 As Decimal 'Incl expense
        Public BudgetLastYear10 As Decimal 'Incl expense
        Public BudgetLastYear11 As Decimal 'Incl expense
        Public BudgetLastYear12 As Decimal 'Incl expense
        Public BudgetLastYear13 As Decimal 'Incl expense

        Public Blocked As Boolean
        Public TaxType As Integer
        Public DefaultTax As String
        Public GAAPFinCat As String

    End Class

    ''' <summary>
    ''' Turns one ACCMAS row into a Glaccount and, under the importer options, into journal lines. A
    ''' row whose Number already has a local mapping is skipped, so delivering the same file again
    ''' adds neither accounts nor balances.
    ''' </summary>
    Private Sub Import(ddx As MelreDorContext, bits() As String)
        Dim r As New ACCMAS
        PastelPartner.FillStruct(bits, r)

        If hasLocalID(Of Glaccount)(r.Number) = True Then Exit Sub

        ' Number is split into a 4-character main code and a 3-character sub code, e.g. "1000010"
        ' gives code "1000" and sub0 "010"; the sub code "000" marks a main account.
        Dim code As String = Left(r.Number, 4)
        Dim sub0 As String = Right(r.Number, 3)

        ' An account with the same accountcode is updated in place; otherwise a fresh one is
        ' initialised against the context.
        Dim acc As Glaccount = Glaccount.FindByAccountcode(ddx, r.Number)
        If IsNothing(acc) Then
            acc = New Glaccount
            acc.Init(ddx)
        End If
        ' Change notifications are suspended while the imported fields are written.
        acc.SuspendPropertyChangeEvent()
        acc.accountcode = r.Number
        ' When DefaultTax is "0", the default becomes not-applicable; otherwise the mapped local
        ' VAT entry for TaxType is used when one exists, with not-applicable as the fallback.
        If r.DefaultTax = "0" Then
            acc.vatdefaultno = ddx.DefaultTaxSystem.NotApplicable.vatno
        ElseIf hasLocalID(Of C_Vattable)(r.TaxType) = True Then
            acc.vatdefaultno = getLocalID(Of C_Vattable)(r.TaxType)
        Else
            acc.vatdefaultno = ddx.DefaultTaxSystem.NotApplicable().vatno
        End If
        ' Main accounts are described like "1000/000 Sales" and sub-accounts like "1000/010
        ' Sales".
        If sub0 = "000" Then
            acc.description = String.Format("{0}/000 {1}", code, r.Description)
        Else
            ' The parent comes from the mapping stored for the 4-character code when the main
            ' account was imported, so the parent link depends on that main row having been
            ' processed earlier.
            acc.parentaccno = getLocalID(Of Glaccount)(code)
            acc.description = String.Format("{0}/{1} {2}", code, sub0, r.Description)
        End If

        ' If an account with this description already exists under the same parent, that record
        ' replaces acc; the type, reconcilable flag, save and mappings below then apply to it.
        Dim dacc As Glaccount = Glaccount.FindByName(ddx, acc.description, acc.parentaccno)
        If Not IsNothing(dacc) Then
            acc = dacc
        End If

        If atm.ContainsKey(r.FinancialCategory) Then
            acc.acctypeno = atm(r.FinancialCategory)
        End If
        ' Bank-type accounts are flagged reconcilable, including reused accounts whose type was
        ' already Bank.
        If acc.acctypeno = Glacctype.Bank Then acc.reconcilable = True
        ddx.Save(acc)

        ' The full number and, for main accounts, the 4-character code both map to the saved
        ' accountno; sub-accounts resolve their parent through the code mapping.
        setMapping(Of Glaccount)(r.Number, acc.accountno)
        If sub0 = "000" Then
            setMapping(Of Glaccount)(code, acc.accountno)
        End If

        ' Math.Round with decimals uses banker's rounding to 2 places, e.g. 10.125 becomes 10.12
        ' and -3.456 becomes -3.46.
        r.BalanceLast1 = Math.Round(r.BalanceLast1, 2)

        ' GLDetail takes precedence over GLBalances; in detail mode only BalanceLast1 is posted,
        ' dated at the end of last year's first period.
        If Importer.option_GLDetail = True Then
            ' Accounts that have sub-accounts are skipped, and so are zero balances.
            If r.BalanceLast1 <> 0 And r.NumberSubAccs = 0 Then
                ' newAJLine returns the journal already cached for this date, so every account's
                ' opening line goes into the same journal.
                Dim ajv As Gl_Adjustmentjournal = newAJLine(ddx, _accperiodsLastYear.GetPeriod(1).End), aj As Gl_Adjustmentjournal_Detail
                aj = ajv.addLine
                aj.description = "Pastel Opening Balance"
                aj.gldate = _accperiodsLastYear.GetPeriod(1).End
                aj.glaccno = acc.accountno
                aj.vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno

                ' Positive balances post as debits and negative ones as credits, e.g. -250.00
                ' becomes a credit of 250.00.
                If r.BalanceLast1 > 0 Then
                    aj.debit = Math.Abs(r.BalanceLast1)
                Else
                    aj.credit = Math.Abs(r.BalanceLast1)
                End If
                ' Header and detail lines are saved after each addition, so the shared journal is
                ' persisted as it grows.
                ddx.Save(ajv)
                ajv.Detail.Save(ddx)
            End If
        ElseIf Importer.option_GLBalances = True Then
            ' In balances mode, each leaf account gets up to 24 lines, one per period end.
            If r.NumberSubAccs = 0 Then
                Dim newBalance As Decimal = 0
                ' ajadd posts one balance value on the journal for the given date. Values that
                ' round to zero add nothing, e.g. 0.004 rounds to 0.00 and is skipped, while
                ' -1234.567 becomes a credit of 1234.57.
                Dim ajadd As Action(Of Date, Decimal) = Sub(datum As Date, balance As Decimal)
                                                            'makes a line
                                                            'adds lines
                                                            'saves
                                                            Dim rand As Decimal = balance
                                                            rand = Math.Round(rand, 2)
                                                            newBalance = balance
                                                            If rand = 0 Then Exit Sub
                                                            'Line
                                                            Dim ajv As Gl_Adjustmentjournal = newAJLine(ddx, datum), aj As Gl_Adjustmentjournal_Detail
                                                            aj = ajv.addLine
                                                            aj.description = String.Format("Pastel Balance {0:dd MMM yyyy}", datum)
                                                            aj.reference = aj.description
                                                            aj.gldate = datum
                                                            aj.glaccno = acc.accountno
                                                            aj.vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno

                                                            If rand > 0 Then
                                                                aj.debit = Math.Abs(rand)
                                                            Else
                                                                aj.credit = Math.Abs(rand)
                                                            End If
                                                            ddx.Save(ajv)
                                                            ajv.Detail.Save(ddx)
                                                        End Sub

                ' Each period value for periods 1 to 12, last year then this year, is posted as
                ' given at its period's end date, with no differencing against the previous
                ' period.
                ajadd(_accperiodsLastYear.GetPeriod(1).End, r.BalanceLast1)
                ajadd(_accperiodsLastYear.GetPeriod(2).End, r.BalanceLast2)
                ajadd(_accperiodsLastYear.GetPeriod(3).End, r.BalanceLast3)
                ajadd(_accperiodsLastYear.GetPeriod(4).End, r.BalanceLast4)
                ajadd(_accperiodsLastYear.GetPeriod(5).End, r.BalanceLast5)
                ajadd(_accperiodsLastYear.GetPeriod(6).End, r.BalanceLast6)
                ajadd(_accperiodsLastYear.GetPeriod(7).End, r.BalanceLast7)
                ajadd(_accperiodsLastYear.GetPeriod(8).End, r.BalanceLast8)
                ajadd(_accperiodsLastYear.GetPeriod(9).End, r.BalanceLast9)
                ajadd(_accperiodsLastYear.GetPeriod(10).End, r.BalanceLast10)
                ajadd(_accperiodsLastYear.GetPeriod(11).End, r.BalanceLast11)
                ajadd(_accperiodsLastYear.GetPeriod(12).End, r.BalanceLast12)

                ajadd(_accperiodsThisYear.GetPeriod(1).End, r.BalanceThis1)
                ajadd(_accperiodsThisYear.GetPeriod(2).End, r.BalanceThis2)
                ajadd(_accperiodsThisYear.GetPeriod(3).End, r.BalanceThis3)
                ajadd(_accperiodsThisYear.GetPeriod(4).End, r.BalanceThis4)
                ajadd(_accperiodsThisYear.GetPeriod(5).End, r.BalanceThis5)
                ajadd(_accperiodsThisYear.GetPeriod(6).End, r.BalanceThis6)
                ajadd(_accperiodsThisYear.GetPeriod(7).End, r.BalanceThis7)
                ajadd(_accperiodsThisYear.GetPeriod(8).End, r.BalanceThis8)
                ajadd(_accperiodsThisYear.GetPeriod(9).End, r.BalanceThis9)
                ajadd(_accperiodsThisYear.GetPeriod(10).End, r.BalanceThis10)
                ajadd(_accperiodsThisYear.GetPeriod(11).End, r.BalanceThis11)
                ajadd(_accperiodsThisYear.GetPeriod(12).End, r.BalanceThis12)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Caches one adjustment journal per date. The first request for a date initialises and
    ''' describes it, and later requests for the same date return that instance. Nothing is saved
    ''' here; callers save after adding lines.
    ''' </summary>
    Private Function newAJLine(ddx As MelreDorContext, datum As Date) As Gl_Adjustmentjournal
        If _Ajournals.ContainsKey(datum) Then Return _Ajournals(datum)
        _Ajournals(datum) = New Gl_Adjustmentjournal
        _Ajournals(datum).Init(ddx)
        _Ajournals(datum).description = String.Format("Pastel Balance {0:dd MMM yyyy}", datum)

        Return _Ajournals(datum)
    End Function

    ''' <summary>
    ''' Runs the account import in order: load shared objects, configure account types, import
    ''' accounts, set control and default accounts, finalise the cached journals, then run
    ''' maintenance. The ACCPRMGL handler relies on mappings made while ACCMAS is imported, and the
    ''' journal clean-up relies on the control accounts that handler sets.
    ''' </summary>
    Public Overrides Sub Run(ddx As MelreDorContext)
        'step 0, modify default system account types.
        Dim unassignedAccount As Glaccount = getObject(Of Glaccount)("import.balances")
        'step 0.1
        _accperiodsLastYear = getObject(Of AccountingPeriods)("lastyear")
        _accperiodsThisYear = getObject(Of AccountingPeriods)("thisyear")

        ' Several category codes share a type: 20, 25 and 30 all become LiabilityLongTerm, 60 and
        ' 80 become Bank, and 5, 40 and 65 become AssetCurrent.
        atm(5) = Glacctype.AssetCurrent
        atm(10) = Glacctype.CapitalCommonStock
        atm(15) = Glacctype.CapitalRetainedEarnings
        atm(20) = Glacctype.LiabilityLongTerm
        atm(25) = Glacctype.LiabilityLongTerm
        atm(30) = Glacctype.LiabilityLongTerm
        atm(35) = Glacctype.AssetFixed
        atm(40) = Glacctype.AssetCurrent
        atm(45) = Glacctype.AssetFixed
        atm(50) = Glacctype.AssetInventory
        atm(55) = Glacctype.AssetAccountsReceivable
        atm(60) = Glacctype.Bank
        atm(65) = Glacctype.AssetCurrent
        atm(70) = Glacctype.LiabilityAccountsPayable
        atm(75) = Glacctype.LiabilityTax
        atm(80) = Glacctype.Bank 'Bank/CCC

        atm(85) = Glacctype.IncomeNonOperating
        atm(90) = Glacctype.Sales
        atm(95) = Glacctype.CostOfSales
        atm(100) = Glacctype.ExpenseNonOperating
        atm(105) = Glacctype.ExpenseOperating
        atm(110) = Glacctype.ExpenseIncomeTax
        atm(115) = Glacctype.IncomeDividends

        ' Every account type first gets sorter 1000, so types absent from the map sort after the
        ' mapped ones.
        For Each ac As Glacctype In ddx.All(Of Glacctype)
            ac.sorter = 1000
            ddx.Save(ac)
        Next

        ' Mapped types get a sorter from their category: codes 85 and above become 5 to 35, and
        ' lower codes become 85 to 160. For example, 90 Sales gets 10 and 5 AssetCurrent gets 85,
        ' which puts income and expense types ahead of balance-sheet types. A type reached from
        ' several codes is saved once per code and keeps the value of the code enumerated last.
        For Each i As Integer In atm.Keys
            Dim nt As Glacctype = ddx.Load(Of Glacctype)(atm(i))
            If i >= 85 Then
                nt.sorter = i - 80
            Else
                nt.sorter = i + 80
            End If

            ddx.Save(nt)
        Next

        ' Each ACCMAS row goes to Import; this happens before ACCPRMGL so that the control account
        ' numbers there can be resolved through the mappings Import records.
        Deliver("ACCMAS", Sub(ByRef bits As String())
                              Import(ddx, bits)
                          End Sub, True, True)

        Deliver("ACCPRMGL", Sub(ByRef bits As String())
                                Dim row As New PastelPartnerBranch.ACCPRMGL
                                PastelPartner.FillStruct(bits, row)
                                ' SalesAcc and PurchAcc are Pastel account numbers, translated to
                                ' local account numbers through the mappings made by Import.
                                ddx.Config.GL_Debtor_Control = getLocalID(Of Glaccount)(row.SalesAcc)
                                ddx.Config.GL_Creditor_Control = getLocalID(Of Glaccount)(row.PurchAcc)

                                ' ensureAccount reuses a top-level account with the given
                                ' description, or creates and saves one of the given type; an
                                ' existing account keeps its own type.
                                Dim ensureAccount = Function(descr As String, atype As String) As Glaccount
                                                        Dim da = Glaccount.FindByName(ddx, descr, Nothing)
                                                        If Not IsNothing(da) Then Return da

                                                        da = New Glaccount
                                                        da.Init(ddx)
                                                        da.description = descr
                                                        da.acctypeno = atype
                                                        ddx.Save(da)

                                                        Return da
                                                    End Function

                                ' Each default posting account is found or created by description,
                                ' and its accountno is stored under the named config key, so
                                ' repeated runs point at the same accounts.
                                ddx.Config.setConfig("gl.acc.vat.input", ensureAccount("Vat Input", Glacctype.LiabilityCurrent).accountno)
                                ddx.Config.setConfig("gl.acc.vat.output", ensureAccount("Vat Output", Glacctype.LiabilityCurrent).accountno)
                                ddx.Config.setConfig("gl.acc.vat.control", ensureAccount("Vat / Tax Control Account", Glacctype.LiabilityCurrent).accountno)

                                ddx.Config.setConfig("gl.acc.dbcontrol", getLocalID(Of Glaccount)(row.SalesAcc))
                                ddx.Config.setConfig("gl.acc.crcontrol", getLocalID(Of Glaccount)(row.PurchAcc))


                                ddx.Config.setConfig("gl.acc.sales", ensureAccount("Sales", Glacctype.Sales).accountno)
                                ddx.Config.setConfig("gl.acc.cos", ensureAccount("Cost of Sales / Purchases", Glacctype.CostOfSales).accountno)
                                ddx.Config.setConfig("gl.acc.stock", ensureAccount("Inventory Control Account", Glacctype.Stock).accountno) ' >GLStockControl
                                ddx.Config.setConfig("gl.acc.stockadj", ensureAccount("Inventory Adjustment", Glacctype.CostOfSales).accountno) ' >GLSalesStockAdj
                                ddx.Config.setConfig("gl.acc.cashcontrol", ensureAccount("Cash Control", Glacctype.AssetCash).accountno) ' >GLCashControl
                                ddx.Config.setConfig("gl.acc.bank", ensureAccount("Bank", Glacctype.Bank).accountno)

                                ddx.Config.setConfig("gl.acc.interest", ensureAccount("Interest Received", Glacctype.IncomeOperating).accountno) ' >GLInterestReceived
                                ddx.Config.setConfig("gl.acc.tillshortages", ensureAccount("Till Shortages", Glacctype.ExpenseOperating).accountno) '>GLCashInTransit
                                ddx.Config.setConfig("gl.acc.pettycash", ensureAccount("Petty cash", Glacctype.AssetCash).accountno)
                                ddx.Config.setConfig("gl.acc.baddebt", ensureAccount("Bad Debts", Glacctype.ExpenseOperating).accountno) ' >GLBadDebts
                                ddx.Config.setConfig("gl.acc.profitloss", ensureAccount("Retained Income / (Accumulated Loss)", Glacctype.CapitalRetainedEarnings).accountno) ' >GLRetainedIncome

                                ddx.Config.setConfig("gl.acc.loyalty", ensureAccount("Loyalty Points Redeemed", Glacctype.ExpenseOperating).accountno) ' >GLLoyaltyRedemption
                                ddx.Config.setConfig("gl.acc.salary", ensureAccount("Salaries & Wages", Glacctype.ExpenseOperating).accountno) ' >GLSalary
                                ddx.Config.setConfig("gl.acc.paye", ensureAccount("PAYE", Glacctype.LiabilityCurrent).accountno) ' >GLPaye
                                ddx.Config.setConfig("gl.acc.uif", ensureAccount("UIF", Glacctype.LiabilityCurrent).accountno) ' >GLUif
                                ddx.Config.setConfig("gl.acc.supplierdiscount", ensureAccount("Discount Received for Cash", Glacctype.IncomeOperating).accountno) ' >GLDiscountReceivedTmp
                                ddx.Config.setConfig("gl.acc.customerdiscount", ensureAccount("Discount Allowed for Cash", Glacctype.ExpenseOperating).accountno) ' >GLDiscountAllowed

                                ddx.Config.setConfig("gl.acc.floatcontrol", ensureAccount("Float Control", Glacctype.AssetCash).accountno)
                                ddx.Config.setConfig("rts.courierexpense.glaccount", ensureAccount("RTS Expense", Glacctype.ExpenseOperating).accountno)

                            End Sub, True, True)

        ' Final pass over the cached journals, one per posting date, after every account row has
        ' added its lines.
        For Each dt As Date In _Ajournals.Keys
            Dim acc As Gl_Adjustmentjournal = _Ajournals(dt)
            ' Lines to remove are collected first and deleted after the scan of acc.Detail.
            Dim dels As New List(Of Gl_Adjustmentjournal_Detail)
            acc.Detail.Load(ddx, False)
            For Each line As Gl_Adjustmentjournal_Detail In acc.Detail
                ' Lines on the debtor control account are dropped when customer detail or balances
                ' are imported, and lines on the creditor control account when supplier detail or
                ' balances are imported.
                If line.glaccno = ddx.Config.GL_Debtor_Control And (Importer.option_CustomerDetail = True Or Importer.option_CustomerBalances = True) Then dels.Add(line)
                If line.glaccno = ddx.Config.GL_Creditor_Control And (Importer.option_SupplierDetail = True Or Importer.option_SupplierBalances = True) Then dels.Add(line)
            Next
            For Each del In dels
                acc.Detail.DeleteItem(ddx, del)
            Next

            ' Whatever the remaining lines leave unbalanced is offset on the import.balances
            ' account. A positive Balance gets a credit of the same size and a negative one a
            ' debit, e.g. 600.00 gives a credit of 600.00. The unassigned account is read only
            ' here, when a journal is out of balance.
            Dim bal As Decimal = acc.Balance
            If bal <> 0 Then
                ' This local atm shadows the category map field within the loop body.
                Dim atm = acc.addLine
                atm.description = "Balancing"
                atm.gldate = dt
                atm.glaccno = unassignedAccount.accountno
                atm.vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno

                If bal > 0 Then
                    atm.credit = Math.Abs(bal)
                Else
                    atm.debit = Math.Abs(bal)
                End If

                ' Header and detail are saved here only when a balancing line was added.
                ddx.Save(acc)
                acc.Detail.Save(ddx)
            End If

        Next

        'step 1, rebuild glaccounts and account types
        Glaccount.Maintenance(ddx)

    End Sub

End Class
