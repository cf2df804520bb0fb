' Builds a side-by-side report of N consecutive periods that steps back from an end month by
' month, by quarter or by rolling twelve-month year. Run computes a trial balance, an income
' statement and a balance sheet for each period and stores them in three dictionaries keyed by
' period index. MakeUnifiedList then reads those dictionaries to build a tree of StatementEntry
' rows with one amount per period. The rows fall into three families: income statement sections,
' balance sheet balances, and asset, liability and equity movements taken from the trial balances.
' Run must finish filling the dictionaries before the list is built, because every builder indexes
' keys 0 through NPeriods. The zero-removed properties return filtered views of the finished list.
Imports melredor.Utils
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports AppCore
Imports System.Linq
Imports System.Dynamic
Imports AppCore.MelsatixLib._Misc
Imports AppCore.Linqpad.util
Imports System.ComponentModel

Imports System.Runtime.CompilerServices

Imports AppCore._Number

Namespace GL


''' <summary>
''' Report showing TrialBalance for 12 periods...moving back in time from pEndYear/pEndMonth
''' </summary>
''' <remarks></remarks>
Partial Public Class TrialBalance12
    Inherits StatementBase
    ''' <summary>
    ''' Key 0 is the period that ends in the end month, and each higher key steps one period further
    ''' back. Run fills all three dictionaries together, and the section builders read keys 0
    ''' through NPeriods from them.
    ''' </summary>
    Public TrialBalanceHistory As New Dictionary(Of Integer, TrialBalance)
    Public IncomeStatementHistory As New Dictionary(Of Integer, IncomeStatement)
    Public BalanceSheetHistory As New Dictionary(Of Integer, BalanceSheet)

    ''' <summary>
    ''' Holds the top-level section headers in the order MakeUnifiedList adds them. Account rows
    ''' hang beneath each header as Children, and every row carries one amount and one end date per
    ''' period.
    ''' </summary>
    Public Property UnifiedList As New List(Of StatementEntry)

    Public Property branchno As Integer? = Nothing
    Public Property projectno As Integer? = Nothing
    Public Property HideZeroAccounts As Boolean = False
    Public Property forDateRange As Boolean = True
    Public Property LevelsShown As Integer = 3

    Public Property DateFrom As Date
    Public Property DateTo As Date


    Public Property PrevDateFrom As Date
    Public Property PrevDateTo As Date

    ''' <summary>
    ''' Run hands this one dictionary to every trial balance, income statement and balance sheet it
    ''' creates, so all periods share it.
    ''' </summary>
    Public Property cache As IDictionary(Of String, Object) = Nothing

    ''' <summary>
    ''' Once Run has set it, this holds the last period index rather than the period count. Every
    ''' loop runs 0 To NPeriods inclusive, which covers N periods.
    ''' </summary>
    Public Property NPeriods As Integer = 12


    Public Property Granularity As GranularityTypes
    Public Property DateZero As Date
    Public Sub New()
    End Sub
    Public Sub Run(ddx As MelreDorContext,
                   pEndYear As Integer,
                   pEndMonth As Integer,
                   Optional N As Integer = 12,
                   Optional _granularity As GranularityTypes = GranularityTypes.Month,
                        Optional cb As Action(Of Integer) = Nothing)
        ' First day of the end month; the balance sheet and movement sections use it as the start
        ' date for their month-year headings.
        DateZero = DateSerial(pEndYear, pEndMonth, 1)

        ' N = 12 gives NPeriods = 11, so the loop below builds periods 0 through 11.
        NPeriods = N - 1

        Granularity = _granularity


        For i = 0 To NPeriods

            ' Reports 1-based progress before the period is computed, so the callback sees 1
            ' through N.
            If cb IsNot Nothing Then cb(i + 1)

            Dim ii As Integer = i
            Dim d As Date
            Dim dfrom As Date
            Dim dto As Date

            If Granularity = GranularityTypes.Month Then

                ' DateSerial rolls months below 1 into earlier years: end month 3 with ii = 5
                ' gives month -2, which becomes month 10 of the previous year.
                d = DateSerial(pEndYear, pEndMonth - ii, 1)

                dfrom = AppCore.Utils.DateFirstDayOfMonth(d)
                dto = AppCore.Utils.DateLastDayOfMonth(d)


            End If

            If Granularity = GranularityTypes.Quarter Then

                d = DateSerial(pEndYear, pEndMonth, 1)
                ' Moves d to month GetQuarter * 3 of the same year, then steps back three months
                ' per period. The period runs from two months before d through d, so if d lands on
                ' month 6, period 0 covers months 4 to 6 and period 1 covers months 1 to 3.
                d = DateSerial(d.Year, d.GetQuarter * 3, 1) ' so much to solve weird behavior!



                d = d.AddMonths(-ii * 3)

                dfrom = AppCore.Utils.DateFirstDayOfMonth(DateSerial(d.Year, d.Month - 2, 1))

                dto = AppCore.Utils.DateLastDayOfMonth(DateSerial(d.Year, d.Month - 0, 1))


            End If

            If Granularity = GranularityTypes.Year Then

                ' Rolling twelve months ending at the end month: with end month 6, the period runs
                ' from month 7 of the year before through the last day of month 6.
                d = DateSerial(pEndYear - ii, pEndMonth, 1)
                dto = AppCore.Utils.DateLastDayOfMonth(d)
                dfrom = AppCore.Utils.DateFirstDayOfMonth(d.AddMonths(-11))

            End If

            Dim tb As New TrialBalance(dfrom, dto)
            tb.branchno = Me.branchno


            tb.cache = cache
            ' Zero accounts are kept in each period's trial balance whatever Me.HideZeroAccounts
            ' says, so account-by-account lookups run against the full list.
            tb.HideZeroAccounts = False
            tb.forDateRange = Me.forDateRange
            tb.LevelsShown = Me.LevelsShown

            tb.Run(ddx)

            TrialBalanceHistory(ii) = tb

            ' The income statement covers dfrom to dto, while the balance sheet below is taken
            ' only at dto.
            Dim is1 = New IncomeStatement(dfrom, dto, Me._branchno, Me.LevelsShown, cache, ddx, Nothing)
            IncomeStatementHistory(ii) = is1

            Dim bs1 As New BalanceSheet(dto, _branchno, LevelsShown, False, cache, ddx, False, Nothing)
            BalanceSheetHistory(ii) = bs1
        Next


        ' Must follow the loop, because every section builder reads all NPeriods + 1 entries of
        ' the history dictionaries.
        MakeUnifiedList()

        If Granularity = GranularityTypes.Month Then

            ' Only the top-level entries of UnifiedList are visited here; child rows keep whatever
            ' headings their builders gave them.
            For Each s As StatementEntry In UnifiedList
                s.HeadingsFromStartDate_MonthYear(DateZero)
            Next
        End If

        If Granularity = GranularityTypes.Quarter Then

            For Each s As StatementEntry In UnifiedList
                s.Headings_Quarter()
            Next
        End If

        If Granularity = GranularityTypes.Year Then

            For Each s As StatementEntry In UnifiedList
                s.Headings_MonthTo()
            Next
        End If

    End Sub
    Private Sub MakeUnifiedList()


        ' Cleared first so a second call does not append a duplicate set of sections.
        UnifiedList.Clear()


        ' VB picks the overload by whether the lambdas compile against IncomeStatement or
        ' BalanceSheet. For the income statement overload, the trailing Boolean marks the section
        ' as an expense; a section with no list function adds only a header row.
        _makeSection("Sales", Function(row) row.SalesNL, Function(row) row.SalesNLTotal)
        _makeSection("Cost of Sales", Function(row) row.CoSNL, Function(row) row.CoSNLTotal, True)
        _makeSection("Gross Profit", Nothing, Function(row) row.GrossProfit)
        _makeSection("Operating Income", Function(row) row.OperatingIncome, Function(row) row.OperatingIncomeTotal)
        _makeSection("Operating Expenses", Function(row) row.OperatingExpense, Function(row) row.OperatingExpenseTotal, True)
        _makeSection("Nett Operating Profit", Nothing, Function(row) row.NettOperatingProfit)

        _makeSection("Non-Operating Income", Function(row) row.NonOperatingIncome, Function(row) row.NonOperatingIncomeTotal)
        _makeSection("Non-Operating Expenses", Function(row) row.NonOperatingExpense, Function(row) row.NonOperatingExpenseTotal, True)
        _makeSection("Nett Profit Before Tax", Nothing, Function(row) row.NBPT_NettProfitBeforeTax)
        _makeSection("Income Tax Expenses", Function(row) row.IncomeTaxExpense, Function(row) row.IncomeTaxExpenseTotal, True)

        _makeSection("Nett Profit After Tax", Nothing, Function(row) row.NettProfitAfterTax)


        ' For balance sheet sections the Boolean picks the sign of account rows: True gives debit
        ' minus credit (assets), False gives credit minus debit. The total-only rows have no
        ' account rows, so their flag has no effect.
        _makeSection("Current Assets", Function(row) row.CurrentAssets, Function(row) row.CurrentAssetsTotal, True)
        _makeSection("Fixed Assets", Function(row) row.FixedAssets, Function(row) row.FixedAssetsTotal, True)
        _makeSection("Total Assets", Nothing, Function(row) row.AssetTotal, True)

        _makeSection("Current Liabilities", Function(row) row.CurrentLiabilities, Function(row) row.CurrentLiabilitiesTotal, False)
        _makeSection("Long-Term Liabilities", Function(row) row.LongTermLiabilities, Function(row) row.LongTermLiabilitiesTotal, False)
        _makeSection("Owners Equity", Function(row) row.OwnersEquity, Function(row) row.OwnersEquityTotal, False)
        _makeSection("Total Liabilites/Equity", Nothing, Function(row) row.LiabilitiesEquityTotal, True)

        ' Movement sections take period activity from each trial balance's GLSummaryForDateRange
        ' for the given account types, not balances from the balance sheets.
        _makeSection("Current Assets (change)", Glacctype.AllCurrentAsset, True)
        _makeSection("Fixed Assets (change)", Glacctype.AllFixedAsset, True)

        _makeSection("Current Liabilities (change)", Glacctype.AllCurrentLiabilities, False)
        _makeSection("Long-Term Liabilities (change)", Glacctype.LongTermLiabilities, False)
        _makeSection("Owners Equity (change)", Glacctype.AllOwnersEquity, False)

    End Sub


    ''' <summary>
    ''' Depth-first search by account number that returns Nothing when nothing matches. Children are
    ''' searched only while nothing has been found, but a later match at the same level overwrites
    ''' an earlier one.
    ''' </summary>
    Private Function FindIn(dta As List(Of sGLaccount), target As sGLaccount) As sGLaccount

        Dim found As sGLaccount = Nothing

        For Each row In dta
            If row.AccountNo = target.AccountNo Then
                found = row
            End If
            If found Is Nothing Then
                found = FindIn(row.Children.ToList, target)
            End If
        Next

        Return found

    End Function

    ''' <summary>
    ''' Copies the account and, for each period, looks the same account number up in that period's
    ''' trial balance. It then recurses so the entry tree mirrors the account's children.
    ''' </summary>
    Private Function FromsGLaccount(current As sGLaccount) As StatementEntry

        Dim s As New StatementEntry
        s.AccountNo = current.AccountNo
        s.AccTypeSection = current.AccTypeSection
        s.Name = current.Name

        For i = 0 To Me.NPeriods

            s.Amounts(i) = FindIn(TrialBalanceHistory(i).Data, current).DebitMinCredit
            s.EndDates(i) = TrialBalanceHistory(i).DateTo
        Next

        For Each child In current.Children
            Dim sc As StatementEntry = FromsGLaccount(child)
            s.Children.Add(sc)
        Next


        Return s

    End Function

    Public ReadOnly Property FlatUnifiedListZeroRemoved As List(Of StatementEntry)
        Get
            Dim u = Me.UnifiedList

            Dim ul = StatementEntry.Flatten(u, Nothing)
            Dim removed As New List(Of StatementEntry)

            ' Drops Nothing entries and every all-zero row that is not a section header, so
            ' headers survive even when they are zero.
            For Each s In ul
                If s Is Nothing Then
                    removed.Add(s)
                ElseIf s._AllZero And Not s.IsSectionHeader Then
                    removed.Add(s)
                End If


            Next

            ' Removal happens in a second pass because changing a List while For Each walks it
            ' throws InvalidOperationException.
            For Each s In removed
                ul.Remove(s)
            Next

            Return ul

        End Get

    End Property
    Public ReadOnly Property UnifiedListZeroRemoved As List(Of StatementEntry)
        Get
            ' A copy is filtered so UnifiedList itself is not replaced or shortened.
            Dim nlist As New List(Of StatementEntry)(Me.UnifiedList)
            nlist = StatementEntry._RemoveZero(nlist)
            Return nlist

        End Get

    End Property

    ''' <summary>
    ''' Builds a header row from totalfunc for every period, then one subtree per account in the
    ''' section, with account amounts looked up period by period.
    ''' </summary>
    Private Function _makeSection(sectionName As String,
                               thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount)),
                               totalfunc As Func(Of IncomeStatement, Decimal),
                               Optional IsExpense As Boolean = False) As StatementEntry

        Dim sSection As New StatementEntry
        sSection.ID = Me.NextID()
        sSection.IsSectionHeader = True
        sSection.Name = sectionName


        For i = 0 To Me.NPeriods
            sSection.Amounts(i) = totalfunc(IncomeStatementHistory(i))
            sSection.EndDates(i) = IncomeStatementHistory(i).DateEnd
        Next

        sSection.IsExpense = IsExpense

        Dim sSectionParent As StatementEntry = sSection

        ' The header is added before its children are built, so UnifiedList keeps the section
        ' order set by MakeUnifiedList.
        Me.UnifiedList.Add(sSection)

        If thelistfunc Is Nothing Then


        Else
            ' The account list comes from period 0 only, so an account found only in earlier
            ' periods gets no row.
            Dim dta As BindingList(Of sGLaccount) = thelistfunc(IncomeStatementHistory(0))

            For Each row In dta
                sSection = _makeStatementEntryFromsGLaccount(sectionName, row, thelistfunc)
                sSection.ParentID = sSectionParent.ID
                ' Pushes the section's flag through the whole subtree, overriding the IsExpense =
                ' True that the builder sets for AccTypeSection "X".
                _setIsExpense(sSection, IsExpense)
                sSectionParent.Children.Add(sSection)
            Next
        End If

        Return sSectionParent

    End Function

    Private Sub _setIsExpense(s As StatementEntry, value As Boolean)
        s.IsExpense = value
        For Each child In s.Children
            _setIsExpense(child, value)
        Next
    End Sub

    Private Function _makeStatementEntryFromsGLaccount(sectionName As String, row As sGLaccount, thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount))) As StatementEntry

        Dim s As New StatementEntry
        s.ID = Me.NextID()
        s.AccountNo = row.AccountNo
        s.Name = row.Name

        s.FullName = row.CPath

        For i = 0 To Me.NPeriods
            Dim r As sGLaccount = _getrow(i, row.AccountNo, thelistfunc)
            ' Uses credit minus debit, and 0 when the account is absent from that period's list.
            ' For example, credits 500 and debits 200 give 300.
            s.Amounts(i) = If(r Is Nothing, 0, r.SumCreditMinDebit)
            s.EndDates(i) = Me.IncomeStatementHistory(i).DateEnd
        Next


        If row.AccTypeSection = "X" Then s.IsExpense = True


        Dim sParent As StatementEntry = s


        For Each child In row.Children
            Dim schild = _makeStatementEntryFromsGLaccount(sectionName, child, thelistfunc)
            schild.ParentID = sParent.ID
            ' Children take the parent's IsExpense, so an "X" parent marks its whole subtree.
            schild.IsExpense = sParent.IsExpense
            s.Children.Add(schild)
        Next

        Return s

    End Function

    ''' <summary>
    ''' Flattens the period's account tree and returns the first row with the account number. This
    ''' repeats for every account and period, so cost grows with accounts squared times periods.
    ''' </summary>
    Private Function _getrow(p0 As Integer, accountno As Integer, thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount))) As sGLaccount

        Dim dta As BindingList(Of sGLaccount) = thelistfunc(IncomeStatementHistory(p0))


        Dim flat As List(Of sGLaccount) = sGLaccount_Summary.Flatten(dta, Nothing)

        For Each row In flat
            If row.AccountNo = accountno Then
                Return row
            End If
        Next


        Return Nothing

    End Function


    Private Function _makeSection(sectionName As String,
                             thelistfunc As Func(Of BalanceSheet, BindingList(Of sGLaccount)),
                             totalfunc As Func(Of BalanceSheet, Decimal),
                             DebitMinCredit As Boolean
                             ) As StatementEntry


        Dim sSection As New StatementEntry
        sSection.ID = Me.NextID()
        sSection.IsSectionHeader = True
        sSection.Name = sectionName

        ' Month-year headings are set here from DateZero whatever the granularity; Run later
        ' applies the granularity's headings to top-level entries.
        sSection.HeadingsFromStartDate_MonthYear(Me.DateZero)

        For i = 0 To Me.NPeriods
            sSection.Amounts(i) = totalfunc(BalanceSheetHistory(i))
            sSection.EndDates(i) = BalanceSheetHistory(i).DateEnd
        Next


        Dim sSectionParent As StatementEntry = sSection

        Me.UnifiedList.Add(sSection)

        If thelistfunc Is Nothing Then


        Else
            ' The account list is read from period 1, so the report needs N of at least 2; with N
            ' = 1 the lookup of key 1 throws KeyNotFoundException.
            Dim dta As BindingList(Of sGLaccount) = thelistfunc(BalanceSheetHistory(1)) ' for a list we need base level row

            For Each row In dta
                sSection = _makeStatementEntryFromsGLaccount(sectionName, row, thelistfunc, DebitMinCredit)
                sSection.ParentID = sSectionParent.ID
                sSectionParent.Children.Add(sSection)
            Next
        End If

        Return sSectionParent

    End Function


    Private Function _makeStatementEntryFromsGLaccount(sectionName As String, row As sGLaccount,
                                                   thelistfunc As Func(Of BalanceSheet, BindingList(Of sGLaccount)),
                                                   DebitMinCredit As Boolean
                                                   ) As StatementEntry
        Dim s As New StatementEntry
        s.ID = Me.NextID()
        s.AccountNo = row.AccountNo
        s.Name = row.Name
        s.AcctypeCode = row.AccTypeCode


        s.HeadingsFromStartDate_MonthYear(Me.DateZero)

        For i = 0 To Me.NPeriods
            Dim r As sGLaccount = _getrow(i, row.AccountNo, thelistfunc)
            ' A missing account gives 0; otherwise DebitMinCredit picks the sign, so debits 800
            ' and credits 300 give 500 for an asset row or -500 for a liability row.
            If r Is Nothing Then
                s.Amounts(i) = 0
            ElseIf DebitMinCredit Then
                s.Amounts(i) = r.DebitMinCredit
            Else
                s.Amounts(i) = r.CreditMinDebit
            End If


            s.EndDates(i) = BalanceSheetHistory(i).DateEnd
        Next


        If row.AccTypeSection = "X" Then s.IsExpense = True


        Dim sParent As StatementEntry = s


        For Each child In row.Children
            Dim schild = _makeStatementEntryFromsGLaccount(sectionName, child, thelistfunc, DebitMinCredit)
            schild.ParentID = sParent.ID
            s.Children.Add(schild)
        Next

        Return s

    End Function


    Private Function _getrow(p0 As Integer, accountno As Integer, thelistfunc As Func(Of BalanceSheet, BindingList(Of sGLaccount))) As sGLaccount

        Dim dta As BindingList(Of sGLaccount) = thelistfunc(BalanceSheetHistory(p0))


        Dim flat As List(Of sGLaccount) = sGLaccount_Summary.Flatten(dta, Nothing)

        For Each row In flat
            If row.AccountNo = accountno Then
                Return row
            End If
        Next


        Return Nothing

    End Function


    ''' <summary>
    ''' Movement section: a header row with, per period, the total of the top-level accounts of the
    ''' given types in that period's trial balance, plus one subtree per account taken from period 0.
    ''' </summary>
    Private Function _makeSection(sectionName As String, gltyps As String(), DebitMinCredit As Boolean) As StatementEntry

        Dim sSection As New StatementEntry
        sSection.ID = Me.NextID()
        sSection.IsSectionHeader = True
        sSection.Name = sectionName

        sSection.HeadingsFromStartDate_MonthYear(Me.DateZero)

        For i = 0 To Me.NPeriods
            ' Each period's header amount is the sum, over the rows byType returns for these
            ' account types, of that period's trial balance movement in the chosen sign.
            Dim rows = TrialBalanceHistory(i).GLSummaryForDateRange.byType(gltyps)
            sSection.Amounts(i) = If(DebitMinCredit, rows.Sum(Function(r) r.DebitMinCredit), rows.Sum(Function(r) r.CreditMinDebit))
            sSection.EndDates(i) = TrialBalanceHistory(i).DateTo
        Next

        Dim sSectionParent As StatementEntry = sSection

        Me.UnifiedList.Add(sSection)

        ' As in the other sections, child rows come from period 0's accounts only.
        For Each row In TrialBalanceHistory(0).GLSummaryForDateRange.byType(gltyps)
            sSection = _makeStatementEntryFromsGLaccount(sectionName, row, gltyps, DebitMinCredit)
            sSection.ParentID = sSectionParent.ID
            sSectionParent.Children.Add(sSection)
        Next

        Return sSectionParent

    End Function

    ''' <summary>
    ''' Recursive like the balance sheet builder, but each period's amount comes from the trial
    ''' balance summary for that period. The end date is the trial balance's DateTo.
    ''' </summary>
    Private Function _makeStatementEntryFromsGLaccount(sectionName As String, row As sGLaccount,
                                                   gltyps As String(),
                                                   DebitMinCredit As Boolean
                                                   ) As StatementEntry

        Dim s As New StatementEntry
        s.ID = Me.NextID()
        s.AccountNo = row.AccountNo
        s.Name = row.Name
        s.AcctypeCode = row.AccTypeCode


        s.HeadingsFromStartDate_MonthYear(Me.DateZero)

        For i = 0 To Me.NPeriods
            If DebitMinCredit Then
                s.Amounts(i) = _getrow(i, row.AccountNo, gltyps).DebitMinCredit
            Else
                s.Amounts(i) = _getrow(i, row.AccountNo, gltyps).CreditMinDebit
            End If


            s.EndDates(i) = TrialBalanceHistory(i).DateTo
        Next


        If row.AccTypeSection = "X" Then s.IsExpense = True


        Dim sParent As StatementEntry = s


        For Each child In row.Children
            Dim schild = _makeStatementEntryFromsGLaccount(sectionName, child, gltyps, DebitMinCredit)
            schild.ParentID = sParent.ID
            s.Children.Add(schild)
        Next

        Return s

    End Function


    Private Function _getrow(p0 As Integer, accountno As Integer, gltyps As String()) As sGLaccount

        ' Looks the account up directly by number in the period's summary; the gltyps argument
        ' plays no part in the lookup.
        Return TrialBalanceHistory(p0).GLSummaryForDateRange.GetByAccountno(accountno)

    End Function


End Class

End Namespace
