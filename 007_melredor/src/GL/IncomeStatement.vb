' Builds a management income statement for a date range, an optional branch and an optional
' project from a condensed summary of general-ledger activity. The constructor runs the summary
' once and copies per-type account lists and credit-minus-debit totals onto the instance. From
' these it derives gross profit, operating profit, profit before tax, EBIT, EBITDA and a projected
' yearly tax, using configured adjustments and a rate chosen by tax year and company type. The
' nested TaxTable turns a profit into tax through ascending bands. Once constructed, the instance
' can be flattened into a tree of StatementEntry rows or written to the console as an aligned
' two-column table.
Imports System.ComponentModel
Imports AppCore


Namespace GL
''' <summary>
''' Amounts keep the summary's credit-minus-debit sign, so expense accounts with debit balances come
''' out negative, which is why the totals below are added rather than subtracted.
''' </summary>
Public Class IncomeStatement


    Public Property branchno As Integer?
    Public Property projectno As Integer?
    Public Property GrossProfit As Decimal
    Public Property GrossProfitMargin As Decimal
    Public Property NettOperatingProfit As Decimal
    Public Property NBPT_NettProfitBeforeTax As Decimal
    Public Property NettProfitAfterTax As Decimal
    Public Property EBIT_NettProfitBeforeTaxAndInterest As Decimal
    Public Property EBITDA_EarningsBeforeInterestTaxDepreciationAmortization As Decimal
    Public Property NettProfitMargin As Decimal

    ''' <summary>
    ''' SalesNL and CoSNL are filled through byTypeNotLinked, while the linked sales and cost pairs
    ''' are totalled separately from this list.
    ''' </summary>
    Public Property LinkedSalesCoSAccounts As BindingList(Of Gl_Sales_Cos_Link)
    Public Property LinkedSalesTotal As Decimal
    Public Property LinkedCostOfSalesTotal As Decimal
    Public Property SalesNL As BindingList(Of sGLaccount)
    Public Property SalesNLTotal As Decimal
    Public Property CoSNL As BindingList(Of sGLaccount)
    Public Property CoSNLTotal As Decimal
    Public Property OperatingIncome As BindingList(Of sGLaccount)
    Public Property OperatingIncomeTotal As Decimal
    Public Property OperatingExpense As BindingList(Of sGLaccount)
    Public Property OperatingExpenseTotal As Decimal
    Public Property NonOperatingExpense As BindingList(Of sGLaccount)
    Public Property NonOperatingExpenseTotal As Decimal
    Public Property NonOperatingIncome As BindingList(Of sGLaccount)
    Public Property NonOperatingIncomeTotal As Decimal
    Public Property IncomeTaxExpense As BindingList(Of sGLaccount)
    Public Property IncomeTaxExpenseTotal As Decimal
    ''' <summary>
    ''' Starts empty and stays empty until MakeUnifiedList fills it; that method clears it first, so
    ''' repeated calls rebuild the list rather than append to it.
    ''' </summary>
    Public Property UnifiedList As New List(Of StatementEntry)
    Public Property AllSalesTotal As Decimal
    Public Property AllCostOfSalesTotal As Decimal
    Public Property AllIncomeTotal As Decimal
    Public Property AllExpenseTotal As Decimal
    Public Property ProfitLossTransfers As BindingList(Of sGLaccount)
    Public Property ProfitLossTransferTotal As Decimal
    Public Property ComputedRetainedEarnings As Decimal
    Public Property typeIncomeNotTaxable As Decimal
    Public Property typeIncomeDividends As Decimal
    Public Property typeIncomeDividendsForeign As Decimal
    Public Property typeIncomeAssetDisposal As Decimal
    Public Property typeIncomeForeign As Decimal
    Public Property typeDepreciationTotal As Decimal
    Public Property typeExpenseInterestTotal As Decimal
    ''' <summary>
    ''' Filled from the same account type as typeExpenseOperatingFixed, so the two hold the same
    ''' sum.
    ''' </summary>
    Public Property typeExpensesFixedTotal As Decimal
    Public Property typeExpenseOperating As Decimal
    Public Property typeExpenseOperatingFixed As Decimal
    Public Property typeExpenseNonOperating As Decimal
    Public Property typeExpenseOther As Decimal

    ''' <summary>
    ''' For sake of reference. Using current date period. Will not vary with different date periods therefore reference only.
    ''' </summary>
    Public Property DateStart As DateTime
    Public Property DateEnd As DateTime

    ''' <summary>
    ''' Starts from profit before tax scaled to twelve months and is then adjusted by configured
    ''' yearly amounts.
    ''' </summary>
    Public Property EstimatedTaxableProfitForTheYear As Decimal
    Public Property EstimatedTaxForTheYear As Decimal
    Public Property EstimatedDepreciation As Decimal
    Public Property EstimatedFinanceCharges As Decimal
    Public Property EstimatedOtherIncomes As Decimal
    Public Property EstimatedOtherExpenses As Decimal

    ''' <summary>
    ''' pLevel, cache and oddx are passed unchanged to the summary run; when oddx is Nothing the
    ''' summary receives Nothing, and a fresh context is created later only for the configuration
    ''' reads.
    ''' </summary>
    Public Sub New(pStart As DateTime, pEnd As DateTime, Optional _branchno As Integer? = Nothing, _
            Optional pLevel As Integer = 1000, _
            Optional cache As IDictionary(Of String, Object) = Nothing, _
            Optional oddx As MelreDorContext = Nothing, _
            Optional _projectno As Integer? = Nothing)

        Dim thestart As DateTime
        ' Equal dates are allowed, giving a single-day range; a reversed range is rejected before
        ' any ledger work.
        If pStart > pEnd Then Throw New InvalidBizException("Start date after End date")
        thestart = pStart
        Dim theEnd As DateTime = pEnd
        Dim thelevel As Integer = pLevel


        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' For sake of reference
        ' Using current date period. Will not vary with different date periods
        ' therefore reference only.
        DateStart = thestart
        DateEnd = theEnd

        With Me
            .branchno = _branchno
            .projectno = _projectno
        End With


        ''''''''''''''''''''''''''''''''
        ' Based upon a condensed summary of gl activities 
        Dim gla As New sGLaccount_Summary

        ' The branch and project filter is set on the summary before Run, so it is in place when
        ' the summary is gathered.
        With gla
            .branchno = _branchno
            .projectno = _projectno
        End With

        gla.Run(thestart, theEnd, thelevel, cache, oddx)


        With Me

            ' Non Operating Income
            .typeIncomeNotTaxable = gla.byType(Glacctype.IncomeNotTaxable).Sum(Function(row) row.SumCreditMinDebit)
            .typeIncomeDividends = gla.byType(Glacctype.IncomeDividends).Sum(Function(row) row.SumCreditMinDebit)
            .typeIncomeDividendsForeign = gla.byType(Glacctype.IncomeDividendsForeign).Sum(Function(row) row.SumCreditMinDebit)
            .typeIncomeAssetDisposal = gla.byType(Glacctype.IncomeAssetDisposal).Sum(Function(row) row.SumCreditMinDebit)
            .typeIncomeForeign = gla.byType(Glacctype.IncomeForeign).Sum(Function(row) row.SumCreditMinDebit)

            ' Operating (A class of gl account)
            .typeExpenseOperating = gla.byType(Glacctype.ExpenseOperating).Sum(Function(row) row.SumCreditMinDebit)
            .typeExpenseOperatingFixed = gla.byType(Glacctype.ExpenseOperatingFixed).Sum(Function(row) row.SumCreditMinDebit)
            .typeDepreciationTotal = gla.byType(Glacctype.ExpenseDepreciation).Sum(Function(row) row.SumCreditMinDebit)
            .typeExpenseInterestTotal = gla.byType(Glacctype.ExpenseInterest).Sum(Function(row) row.SumCreditMinDebit)
            .typeExpensesFixedTotal = gla.byType(Glacctype.ExpenseOperatingFixed).Sum(Function(row) row.SumCreditMinDebit)

            ' Non Operating (B class of gl account)
            .typeExpenseNonOperating = gla.byType(Glacctype.ExpenseNonOperating).Sum(Function(row) row.SumCreditMinDebit)

            'Usually these types should .pnl amounts should not exist
            .typeExpenseOther = gla.byType(Glacctype.ExpenseOther).Sum(Function(row) row.SumCreditMinDebit)

            ' linking sales with cost of sales
            .LinkedSalesCoSAccounts = gla.LinkedSalesCOSAccounts

            ' Linked cost totals are negated before accumulating, so sales of 1000 with a cost
            ' total of 400 give LinkedCostOfSalesTotal -400 and contribute 600 to gross profit.
            .LinkedSalesTotal = 0
            .LinkedCostOfSalesTotal = 0
            Dim obj As Gl_Sales_Cos_Link
            For Each obj In .LinkedSalesCoSAccounts
                .LinkedSalesTotal = .LinkedSalesTotal + obj.SalesTotal
                .LinkedCostOfSalesTotal = .LinkedCostOfSalesTotal + (obj.CosTotal * -1)
            Next

            ' Sales 
            .SalesNL = gla.byTypeNotLinked(Glacctype.Sales)
            .SalesNLTotal = .SalesNL.Sum(Function(row) row.SumCreditMinDebit)
            .AllSalesTotal = .LinkedSalesTotal + .SalesNLTotal

            ' Cost of Sales
            .CoSNL = gla.byTypeNotLinked(Glacctype.CostOfSales, Glacctype.CostOfSalesDirectLabour, _
                                      Glacctype.CostOfSalesDirectMaterial)
            .CoSNLTotal = .CoSNL.Sum(Function(row) row.SumCreditMinDebit)
            .AllCostOfSalesTotal = .LinkedCostOfSalesTotal + .CoSNLTotal

            ' Gross Profit
            .GrossProfit = .AllSalesTotal + .AllCostOfSalesTotal

            ' Gross Profit Margin
            Dim am As New AccountingMeasures2(Me)
            ' am was given this instance; its gross margin is read only after GrossProfit and
            ' AllSalesTotal are set, and its net margin further down only after profit before tax
            ' is set.
            .GrossProfitMargin = am.GrossProfitMargin

            ' Operating Income (net)
            .OperatingIncome = gla.byType(Glacctype.IncomeOperating)
            .OperatingIncomeTotal = .OperatingIncome.Sum(Function(row) row.SumCreditMinDebit)

            ' Operating Expenses
            .OperatingExpense = gla.byType(Glacctype.AllOperatingExpenses)
            .OperatingExpenseTotal = .OperatingExpense.Sum(Function(row) row.SumCreditMinDebit)

            ' Non Operating expenses
            .NonOperatingExpense = gla.byType(Glacctype.AllNonOperatingExpenses)
            .NonOperatingExpenseTotal = .NonOperatingExpense.Sum(Function(row) row.SumCreditMinDebit)

            ' Non Operating income
            .NonOperatingIncome = gla.byType(Glacctype.AllNonOperatingIncome)
            .NonOperatingIncomeTotal = .NonOperatingIncome.Sum(Function(row) row.SumCreditMinDebit)

            ' These two totals are for reporting; the profit lines below are built from the
            ' section totals directly.
            .AllIncomeTotal = .AllSalesTotal + .OperatingIncomeTotal + .NonOperatingIncomeTotal
            .AllExpenseTotal = .AllCostOfSalesTotal + .OperatingExpenseTotal + .NonOperatingExpenseTotal

            ' Operating expense totals are negative, so adding them lowers profit: gross profit
            ' 600, operating income 50 and operating expenses -300 give 350.
            .NettOperatingProfit = _
                .GrossProfit + _
                .OperatingIncomeTotal + .OperatingExpenseTotal ' Operating

            .NBPT_NettProfitBeforeTax = _
                .NettOperatingProfit + (.NonOperatingIncomeTotal + .NonOperatingExpenseTotal) ' Non-Operating

            ' Interest and depreciation totals are negative credit-minus-debit figures, so
            ' subtracting interest and adding negated depreciation both add them back: NBPT 100,
            ' interest -20 and depreciation -30 give EBIT 120 and EBITDA 150.
            Me.EBIT_NettProfitBeforeTaxAndInterest = Me.NBPT_NettProfitBeforeTax - Me.typeExpenseInterestTotal
            Me.EBITDA_EarningsBeforeInterestTaxDepreciationAmortization = Me.EBIT_NettProfitBeforeTaxAndInterest + (Me.typeDepreciationTotal * -1)

            ' Nett Profit Margin
            Me.NettProfitMargin = am.NettProfitMargin


            ' Income tax
            .IncomeTaxExpense = gla.byType(Glacctype.ExpenseIncomeTax)
            .IncomeTaxExpenseTotal = .IncomeTaxExpense.Sum(Function(row) row.SumCreditMinDebit)


            ' Nett Profit after tax
            .NettProfitAfterTax = .NBPT_NettProfitBeforeTax + .IncomeTaxExpenseTotal

            ' Profit/Loss Transfer
            .ProfitLossTransfers = gla.byType(Glacctype.PLTransfer)
            .ProfitLossTransferTotal = .ProfitLossTransfers.Sum(Function(row) row.SumCreditMinDebit)

            ' Profit after tax plus any P/L transfer postings in the range.
            .ComputedRetainedEarnings = .NettProfitAfterTax + .ProfitLossTransferTotal

        End With

        ' Estimated Tax
        Me.EstimatedTaxableProfitForTheYear = (Me.NBPT_NettProfitBeforeTax / (Utils.DateDiffInMonths(Me.DateStart, Me.DateEnd) + 1)) * 12


        ' Profit before tax was annualised by dividing by the months between the dates plus one
        ' and multiplying by 12, so if the helper counts 5 months for a six-month range, 60000
        ' becomes 120000. A Nothing context is replaced here because the configuration reads need
        ' one, even though the summary ran without it.
        If oddx Is Nothing Then oddx = Main.newMelreDorContext()
        Me.EstimatedOtherIncomes = oddx.Config.getConfigDecimal("gl.report.management.projectedtax.other_income")
        Me.EstimatedOtherExpenses = oddx.Config.getConfigDecimal("gl.report.management.projectedtax.other_expenses")
        Me.EstimatedDepreciation = oddx.Config.getConfigDecimal("gl.report.management.projectedtax.depreciation")
        Me.EstimatedFinanceCharges = oddx.Config.getConfigDecimal("gl.report.management.projectedtax.finance_charges")
        ' Other income raises the estimate while other expenses, depreciation and finance charges
        ' lower it, so the result can turn negative.
        Me.EstimatedTaxableProfitForTheYear += Me.EstimatedOtherIncomes
        Me.EstimatedTaxableProfitForTheYear -= Me.EstimatedOtherExpenses
        Me.EstimatedTaxableProfitForTheYear -= Me.EstimatedDepreciation
        Me.EstimatedTaxableProfitForTheYear -= Me.EstimatedFinanceCharges

        ' Reset before the year is chosen, so a tax year with no matching branch leaves the
        ' estimate at 0.
        Me.EstimatedTaxForTheYear = 0
        ' The tax year is taken twelve months after the start: a start in March of year Y lands in
        ' March of Y+1 and yields Y+1, while a start in April of Y yields Y+2.
        If Me.CompanyTaxYearFromDate(Me.DateStart.AddMonths(12)) = 2023 Then
            EstimateTax2023(oddx)
        End If

        If Me.CompanyTaxYearFromDate(Me.DateStart.AddMonths(12)) = 2024 Then
            EstimateTax2024(oddx)
        End If

    End Sub

    ''' <summary>
    ''' Months from April onward count toward the following year, so March maps to its own calendar
    ''' year and April to the next.
    ''' </summary>
    Private Function CompanyTaxYearFromDate(dt As Date) As Integer
        ' This code is same as Gl account yaer form Datecompute function

        Dim yr As Integer
        If dt.Month >= 4 Then
            yr = dt.Year + 1
        Else
            yr = dt.Year
        End If
        Return yr
    End Function

    Private Sub EstimateTax2023(ddx As MelreDorContext)

        Dim whatBusiness As String

        ' Only the values company and smallbusiness set a figure; any other configured type leaves
        ' the estimate at the 0 set by the constructor.
        whatBusiness = ddx.Config.getConfigStr("gl.za.company_type", True)

        If whatBusiness = "company" Then
            If Me.EstimatedTaxableProfitForTheYear > 0 Then
                ' Flat rate on positive profit, rounded to two decimals; a loss or zero produces
                ' no tax.
                Me.EstimatedTaxForTheYear = Math.Round(Me.EstimatedTaxableProfitForTheYear * 0.28D, 2)
            Else
                Me.EstimatedTaxForTheYear = 0
            End If
        ElseIf whatBusiness = "smallbusiness" Then

            Dim taxtable As New TaxTable
            ' Current tax values is from 2016 budget
            taxtable.AddLevel(91250, 0, 0)
            taxtable.AddLevel(365000, 0, 7)
            taxtable.AddLevel(550000, 19163, 21)
            ' Decimal.MaxValue as the last upper bound makes every smaller profit fall into some
            ' band.
            taxtable.AddLevel(Decimal.MaxValue, 58013, 28)
            Me.EstimatedTaxForTheYear = taxtable.Calculate(Me.EstimatedTaxableProfitForTheYear)
        End If

    End Sub
    Private Sub EstimateTax2024(ddx As MelreDorContext)

        Dim whatBusiness As String

        whatBusiness = ddx.Config.getConfigStr("gl.za.company_type", True)

        If whatBusiness = "company" Then
            If Me.EstimatedTaxableProfitForTheYear > 0 Then
                ' Same structure as the other year, with a 27 percent flat rate for companies.
                Me.EstimatedTaxForTheYear = Math.Round(Me.EstimatedTaxableProfitForTheYear * 0.27D, 2)
            Else
                Me.EstimatedTaxForTheYear = 0
            End If
        ElseIf whatBusiness = "smallbusiness" Then

            Dim taxtable As New TaxTable
            ' Current tax values is from 2022 budget
            taxtable.AddLevel(95750, 0, 0)
            taxtable.AddLevel(365000, 0, 7)
            taxtable.AddLevel(550000, 18848, 21)
            taxtable.AddLevel(Decimal.MaxValue, 57698, 27)
            Me.EstimatedTaxForTheYear = taxtable.Calculate(Me.EstimatedTaxableProfitForTheYear)
        End If

    End Sub
    ''' <summary>
    ''' Band table in which each entry holds an exclusive upper bound, a base amount and a
    ''' percentage applied to the part of the income above the band's lower bound.
    ''' </summary>
    Private Class TaxTable
        Private Class TaxTableEntry
            Public Property LowerThreshold As Decimal
            Public Property UpperThreshold As Decimal
            Public Property BaseAmount As Decimal
            Public Property Percentage As Decimal
        End Class
        Private table As New List(Of TaxTableEntry)
        ''' <summary>
        ''' Remembers the last band added so the next one starts where it ended; the first band
        ''' keeps the default lower bound of 0.
        ''' </summary>
        Private prev As TaxTableEntry = Nothing

        Public Sub AddLevel(th As Decimal, ba As Decimal, pc As Decimal)
            Dim tte As New TaxTableEntry
            tte.UpperThreshold = th
            tte.BaseAmount = ba
            tte.Percentage = pc
            If prev IsNot Nothing Then tte.LowerThreshold = prev.UpperThreshold
            prev = tte
            table.Add(tte)
        End Sub

        ''' <summary>
        ''' Returns from the first band whose upper bound exceeds the income; a negative income
        ''' falls in the first band, which yields 0 with the zero-rate first bands used above, and
        ''' an income not below any upper bound returns 0.
        ''' </summary>
        Public Function Calculate(income As Decimal) As Decimal
            For Each tte As TaxTableEntry In table
                If income < tte.UpperThreshold Then
                    Return tte.BaseAmount + ((income - tte.LowerThreshold) * tte.Percentage / 100)
                End If
            Next
            Return 0
        End Function
    End Class

#Region "unified statement"
    ''' <summary>
    ''' Recursively copies an account and all of its descendants into StatementEntry nodes, using
    ''' each account's own CreditMinDebit rather than the summed figure.
    ''' </summary>
    Private Function _makeStatementEntryFromsGLaccount(sectionName As String, row As sGLaccount) As StatementEntry
        Dim child As sGLaccount
        Dim entry As StatementEntry
        Dim ret As New StatementEntry
        ret.AccountNo = row.AccountNo
        ret.Name = row.Name
        ret.Amount_1 = row.CreditMinDebit
        For Each child In row.Children
            entry = _makeStatementEntryFromsGLaccount(sectionName, child)
            ret.Children.Add(entry)
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Adds a header row carrying the section total, then one top-level entry per account group;
    ''' passing Nothing gives a header-only row, which is how the subtotal lines are made.
    ''' </summary>
    Private Sub _makeSection(sectionName As String, thelist As BindingList(Of sGLaccount), Optional total As Decimal = 0)
        Dim entry As New StatementEntry
        entry.IsSectionHeader = True
        entry.Name = sectionName
        entry.Amount_1 = total
        UnifiedList.Add(entry)

        If thelist Is Nothing Then
            'do nothing
        Else
            Dim group As sGLaccount
            For Each group In thelist
                entry = _makeStatementEntryFromsGLaccount(sectionName, group)
                UnifiedList.Add(entry)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads the lists and totals the constructor computed. The linked-sales header carries no
    ''' amount, and each link becomes a node with its sales and cost entries as children, the cost
    ''' keeping its raw sign rather than the negated one used in the totals.
    ''' </summary>
    Public Sub MakeUnifiedList()
        UnifiedList.Clear()

        Dim se, g, s, c As StatementEntry
        Const grouping = "Linked Sales"
        g = New StatementEntry
        g.Name = grouping
        g.IsSectionHeader = True
        Dim link As Gl_Sales_Cos_Link
        For Each link In Me.LinkedSalesCoSAccounts
            se = New StatementEntry
            se.Name = link.groupingdescription
            s = New StatementEntry
            s.Name = link.SalesDescription
            s.Amount_1 = link.SalesTotal
            c = New StatementEntry
            c.Name = link.CosDescription
            c.Amount_1 = link.CosTotal
            se.Children.Add(s)
            se.Children.Add(c)
            g.Children.Add(se)
        Next
        UnifiedList.Add(g)

        _makeSection("Sales", Me.SalesNL, Me.SalesNLTotal)
        _makeSection("Cost of Sales", Me.CoSNL, Me.CoSNLTotal)
        _makeSection("Gross Profit", Nothing, Me.GrossProfit)

        _makeSection("Operating Income", Me.OperatingIncome, Me.OperatingIncomeTotal)
        _makeSection("Operating Expenses", Me.OperatingExpense, Me.OperatingExpenseTotal)
        _makeSection("Nett Operating Profit", Nothing, Me.NettOperatingProfit)

        _makeSection("Non-Operating Income", Me.NonOperatingIncome, Me.NonOperatingIncomeTotal)
        _makeSection("Non-Operating Expenses", Me.NonOperatingExpense, Me.NonOperatingExpenseTotal)
        _makeSection("Nett Profit Before Tax", Nothing, Me.NBPT_NettProfitBeforeTax)

        _makeSection("P/L Transfers", Me.ProfitLossTransfers, Me.ProfitLossTransferTotal)

    End Sub
    ''' <summary>
    ''' Rebuilds the list before printing, so the output reflects the current values.
    ''' </summary>
    Public Sub PrintToConsoleUnifiedList()
        MakeUnifiedList()


        Dim ent, e, e2 As StatementEntry
        With New ConsoleTableBuilder("description", "amount")
            .suppressHeader = True
            .setColumnSettings("description", 50)
            .setColumnSettings("amount", 10, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")

            ' This opening section pairs with the EndSection written before the first header,
            ' keeping the nesting balanced.
            .BeginSection()

            For Each ent In Me.UnifiedList
                If ent.IsSectionHeader Then
                    .EndSection()
                    .Heading(ent.Name, ent.Amount_1)
                    .BeginSection()
                Else
                    .Write(ent.Name, ent.Amount_1)

                End If

                ' Only two levels below each row are written; deeper descendants stay in the list
                ' but are not printed.
                For Each e In ent.Children

                    .BeginSection()
                    .Write(e.Name, e.Amount_1)
                    For Each e2 In e.Children

                        .BeginSection()
                        .Write(e2.Name, e2.Amount_1)
                        .EndSection()

                    Next

                    .EndSection()
                Next

            Next

        End With

    End Sub

#End Region


#Region "Print To Console"

    ''' <summary>
    ''' Prints directly from the stored lists rather than from UnifiedList, covering linked sales,
    ''' sales, cost of sales, gross profit, operating expenses and profit before tax; accounts show
    ''' their own CreditMinDebit, and linked costs keep their raw sign.
    ''' </summary>
    Public Sub PrintToConsole()

        With New ConsoleTableBuilder("description", "amount")
            .suppressHeader = True
            .setColumnSettings("description", 50)
            .setColumnSettings("amount", 10, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
            .Heading("Linked Sales")
            .BeginSection()
            Dim obj As Gl_Sales_Cos_Link
            For Each obj In Me.LinkedSalesCoSAccounts
                .BeginSection()
                .Heading(obj.groupingdescription)
                .Write(obj.SalesDescription, obj.SalesTotal)
                .Write(obj.CosDescription, obj.CosTotal)
                .EndSection()
            Next


            .EndSection()
            .Heading("Sales")
            .BeginSection()
            Dim sales As sGLaccount
            For Each sales In Me.SalesNL
                .Write(sales.Name, sales.CreditMinDebit)
            Next
            .EndSection()
            .Total("Total", Me.SalesNLTotal)

            .Heading("Cost of Sales")
            .BeginSection()
            Dim sourcesupplies As sGLaccount
            For Each sourcesupplies In Me.CoSNL
                .Write(sourcesupplies.Name, sourcesupplies.CreditMinDebit)
            Next
            .EndSection()
            .Total("Total", Me.CoSNLTotal)

            .Total("Gross Profit", Me.GrossProfit)

            .Heading("Operating Expenses")
            .BeginSection()
            Dim opex As sGLaccount
            For Each opex In Me.OperatingExpense
                .Write(opex.Name, opex.CreditMinDebit)
            Next
            .EndSection()
            .Total("Total", Me.OperatingExpenseTotal)

            .Total("Nett Profit Before Tax", Me.NBPT_NettProfitBeforeTax)

        End With

    End Sub
#End Region

End Class
End Namespace
