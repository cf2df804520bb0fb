' Builds a multi-period balance sheet by constructing one BalanceSheet per period, each ending one
' month, quarter or year before the next, and merging them into a single tree of StatementEntry
' rows whose Amounts and EndDates are indexed by period. The constructor fills Data first.
' MakeUnifiedList then turns each section of the period-1 sheet into a header entry with nested
' account entries, and the constructor finally relabels the headers for the chosen granularity.
' Every account entry takes its values by looking up the same account number in each period's
' sheet, so all periods share one account layout. The zero-removed and flattened views,
' GetEntries, the chart conversion and the console dump all read UnifiedList after construction.
Imports System.ComponentModel
Imports AppCore

Namespace GL

Public Class BalanceSheet12
    ''' <summary>
    ''' Keyed by period index from 0 to NPeriods; index 0 is the period containing the end month,
    ''' and each higher index steps one period further back.
    ''' </summary>
    Public Data As New Dictionary(Of Integer, BalanceSheet)
    
    Public Property DateZero As Date
    Public Property BranchNo As Integer?
    ''' <summary>
    ''' After construction this holds N - 1, the last period index rather than the count, so N = 12
    ''' makes every period loop run from 0 to 11.
    ''' </summary>
    Public Property NPeriods As Integer = 12
    Public Property Granularity As GranularityTypes
    Public Property UnifiedList As New List(Of StatementEntry)
    Public ReadOnly Property FlatUnifiedList As List(Of StatementEntry)
        Get
            Return StatementEntry.Flatten(Me.UnifiedList, Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Entries are gathered first and removed in a second pass, because removing from a List while
    ''' enumerating it with For Each throws. Nothing entries and all-zero non-header entries are
    ''' dropped, while section headers stay even when zero. Each collected occurrence leads to one
    ''' Remove call, so duplicates are all removed.
    ''' </summary>
    Public ReadOnly Property FlatUnifiedListZeroRemoved As List(Of StatementEntry)
        Get
            Dim list = StatementEntry.Flatten(Me.UnifiedList, Nothing)
            Dim zeros = New List(Of StatementEntry)
            For Each i In list
                If i Is Nothing Then
                    zeros.Add(i)
                ElseIf i._AllZero = True And Not i.IsSectionHeader Then
                    zeros.Add(i)
                End If
            Next
            For Each i In zeros
                list.Remove(i)
            Next
            Return list
        End Get
    End Property

    Public ReadOnly Property UnifiedListZeroRemoved As List(Of StatementEntry)
        Get
            ' A copy of UnifiedList is passed, so the list handed to _RemoveZero is not the stored
            ' one.
            Dim lst = New List(Of StatementEntry)(Me.UnifiedList)
            lst = StatementEntry._RemoveZero(lst)
            Return lst
        End Get
    End Property

    Public Sub New(ddx As MelreDorContext, pEndYear As Integer, pEndMonth As Integer, _branchno As Integer?,
                   Optional pLevel As Integer = 1000,
                   Optional cb As Action(Of Integer) = Nothing,
                   Optional cache As IDictionary(Of String, Object) = Nothing,
                   Optional N As Integer = 12, Optional _granularity As GranularityTypes = GranularityTypes.Month)

        Dim _datefrom As Date
        Dim _dateto As Date

        ' First day of the end month; the month headings are computed from this date.
        Me.DateZero = DateSerial(pEndYear, pEndMonth, 1)
        Me.BranchNo = _branchno

        Me.NPeriods = N - 1
        Me.Granularity = _granularity


        For i = 0 To Me.NPeriods
            If Not cb Is Nothing Then
                cb(i + 1)
            End If

            Dim dt_temp As Date
            If Me.Granularity = GranularityTypes.Month Then
                ' DateSerial rolls month values below 1 back into earlier years, so end month 3
                ' with i = 4 gives month -1, which is November of the previous year.
                dt_temp = DateSerial(pEndYear, pEndMonth - i, 1)
                _dateto = Utils.DateLastDayOfMonth(dt_temp)
                _datefrom = Utils.DateFirstDayOfMonth(dt_temp)
            End If
            If Me.Granularity = GranularityTypes.Quarter Then
                dt_temp = DateSerial(pEndYear, pEndMonth, 1)
                ' GetQuarter times three is used as the last month of the quarter containing the
                ' end month. Each step then moves back three months, and the range spans that
                ' month and the two before it.
                dt_temp = DateSerial(dt_temp.Year, dt_temp.GetQuarter * 3, 1)
                dt_temp = dt_temp.AddMonths(-(i * 3))
                _dateto = Utils.DateLastDayOfMonth(DateSerial(dt_temp.Year, dt_temp.Month, 1))
                _datefrom = Utils.DateFirstDayOfMonth(DateSerial(dt_temp.Year, dt_temp.Month - 2, 1))
            End If
            If Me.Granularity = GranularityTypes.Year Then
                ' Each yearly period is a rolling twelve-month window ending with the end month of
                ' an earlier year, so end month 6 covers July of the year before through June.
                dt_temp = DateSerial(pEndYear - i, pEndMonth, 1)
                _dateto = Utils.DateLastDayOfMonth(dt_temp)
                _datefrom = Utils.DateFirstDayOfMonth(dt_temp.AddMonths(-11))
            End If

            'in this instance, _dateto is the most important part about the constructor for balance sheet
            Dim s As New BalanceSheet(_dateto, _branchno, pLevel, False, cache, ddx, False, _datefrom)
            Me.Data(i) = s
        Next
        ' Sections are built only after every period exists, because _makeSection reads Data(1)
        ' for the account layout and every index up to NPeriods for amounts.
        Me.MakeUnifiedList()

        If Me.Granularity = GranularityTypes.Month Then
            ' Only the top-level entries added by _makeSection are relabelled here, and Nothing
            ' entries are skipped.
            For Each i In Me.UnifiedList
                If i Is Nothing Then
                    Continue For
                End If
                i.HeadingsFromStartDate_MonthYear(Me.DateZero)
            Next
        End If

        If Me.Granularity = GranularityTypes.Quarter Then
            For Each i In Me.UnifiedList
                If i Is Nothing Then
                    Continue For
                End If
                i.Headings_Quarter()
            Next
        End If

        If Me.Granularity = GranularityTypes.Year Then
            For Each i In Me.UnifiedList
                If i Is Nothing Then
                    Continue For
                End If
                i.Headings_MonthTo()
            Next
        End If
    End Sub


    Public Function ConvertToChartPoints(entry As StatementEntry) As List(Of StatementChartDatapoint)
        Dim chartpoints = New List(Of StatementChartDatapoint)
        Dim multiplier As Integer = 1
        If entry.IsExpense Then
            multiplier = -1
        End If
        For Each i In entry.Amounts
            ' Expense entries are sign-flipped, so an amount of 250 plots as -250. Each point
            ' takes the end date stored under the same period index as its amount.
            chartpoints.Add(New StatementChartDatapoint(i.Value * multiplier, entry.EndDates(i.Key)))
        Next
        Return chartpoints
    End Function

    ''' <summary>
    ''' Linear search through one period's flattened account tree; returns Nothing when that period
    ''' has no row with the account number.
    ''' </summary>
    Private Function _getrow(p0 As Integer, accountno As Integer, thelistfunc As Func(Of BalanceSheet, BindingList(Of sGLaccount))) As sGLaccount
        Dim _list = thelistfunc(Me.Data(p0))
        For Each i In sGLaccount_Summary.Flatten(_list, Nothing)
            If i.AccountNo = accountno Then
                Return i
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one entry per account and recurses into its children, pulling that account's balance
    ''' from every period. The flag chooses debit minus credit or credit minus debit.
    ''' </summary>
    Private Function _makeStatementEntryFromsGLaccount(sectionName As String, row As sGLaccount, thelistfunc As Func(Of BalanceSheet, BindingList(Of sGLaccount)), DebitMinCredit As Boolean) As StatementEntry
        Dim sf As New StatementEntry
        sf.ID = NextID()
        sf.AccountNo = row.AccountNo
        sf.Name = row.Name
        sf.AcctypeCode = row.AccTypeCode
        sf.HeadingsFromStartDate_MonthYear(Me.DateZero)

        For i = 0 To Me.NPeriods
            If DebitMinCredit Then
                ' Each account in the layout must exist in every period, because the row returned
                ' by _getrow is dereferenced without a Nothing check.
                sf.Amounts(i) = _getrow(i, row.AccountNo, thelistfunc).DebitMinCredit
            Else
                sf.Amounts(i) = _getrow(i, row.AccountNo, thelistfunc).CreditMinDebit
            End If
            sf.EndDates(i) = Me.Data(i).DateEnd
        Next

        ' Section code X marks the entry as an expense, which ConvertToChartPoints uses to invert
        ' its sign.
        If row.AccTypeSection = "X" Then
            sf.IsExpense = True
        End If

        For Each j In row.Children
            Dim t = _makeStatementEntryFromsGLaccount(sectionName, j, thelistfunc, DebitMinCredit)
            ' ParentID links the child to this entry's NextID value, so flattened entries still
            ' point to their parent.
            t.ParentID = sf.ID
            sf.Children.Add(t)
        Next
        Return sf
    End Function


    ''' <summary>
    ''' Creates a section header holding the section total for each period, appends it to
    ''' UnifiedList, then attaches account entries as children. A Nothing totalfunc leaves the
    ''' header amounts unset, and a Nothing thelistfunc gives a total-only row with no children.
    ''' </summary>
    Private Function _makeSection(sectionName As String, thelistfunc As Func(Of BalanceSheet, BindingList(Of sGLaccount)), totalfunc As Func(Of BalanceSheet, Decimal), DebitMinCredit As Boolean) As StatementEntry
        Dim sf As New StatementEntry
        sf.ID = NextID()
        sf.IsSectionHeader = True
        sf.Name = sectionName
        sf.HeadingsFromStartDate_MonthYear(Me.DateZero)
        For i = 0 To Me.NPeriods
            If totalfunc IsNot Nothing Then sf.Amounts(i) = totalfunc(Me.Data(i))
            sf.EndDates(i) = Me.Data(i).DateEnd
        Next
        'add everything to this statement entry
        Dim parent As StatementEntry = sf
        Me.UnifiedList.Add(sf)
        If thelistfunc Is Nothing Then
            '(total is zero, computed elsewhere)
        Else
            ' The account layout comes from period index 1 only, so accounts absent from that
            ' sheet do not appear. N must be at least 2, or this Data lookup throws
            ' KeyNotFoundException.
            Dim _l = thelistfunc(Me.Data(1)) '(1) should always exist
            For Each j In _l
                Dim t = _makeStatementEntryFromsGLaccount(sectionName, j, thelistfunc, DebitMinCredit)
                t.ParentID = parent.ID
                parent.Children.Add(t)
            Next
        End If
        Return parent
    End Function

    Private _nextID As Integer = 0
    ''' <summary>
    ''' Per-instance counter shared by all sections, so the first entry gets 1 and IDs stay unique
    ''' within this object, continuing across repeated MakeUnifiedList calls.
    ''' </summary>
    Private Function NextID() As Integer
        _nextID += 1
        Return _nextID
    End Function

    Public Property LiquidAssets As StatementEntry
    Public Property CurrentAssets As StatementEntry
    Public Property FixedAssets As StatementEntry
    Public Property TotalAssets As StatementEntry

    Public Property CurrentLiabilities As StatementEntry
    Public Property LongTermLiabilities As StatementEntry
    Public Property OwnersEquity As StatementEntry
    Public Property TotalLiabilites As StatementEntry
    Public Property TotalLiabilitesEquity As StatementEntry
    Public Property ProfitLoss As StatementEntry
    Public Property Balance As StatementEntry

    ''' <summary>
    ''' Matches against the flattened tree by exact type code. Entries with no code are skipped,
    ''' including every header from _makeSection, which never sets one.
    ''' </summary>
    Public Function GetEntries(typ As String) As List(Of StatementEntry)
        Dim f = Me.FlatUnifiedList()
        Dim r As New List(Of StatementEntry)
        For Each i In f
            If i Is Nothing Then
                Continue For
            End If
            If i.AcctypeCode Is Nothing Then
                Continue For
            End If
            If i.AcctypeCode = typ Then
                r.Add(i)
            End If
        Next
        Return r
    End Function

    Public Sub PrintToConsoleUnifiedList()
        ' MakeUnifiedList appends without clearing, so this call adds another full set of sections
        ' to UnifiedList and points the section properties at the new entries.
        Me.MakeUnifiedList()
        Dim tbl = New AppCore.ConsoleTableBuilder({"description", "amount 1", "amount 2", "amount 3"})
        tbl.suppressHeader = True
        tbl.setColumnSettings("description", 30, ConsoleTableBuilder.ConsoleTextColumnAlignment.Left, Nothing)
        tbl.setColumnSettings("amount 1", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        tbl.setColumnSettings("amount 2", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        tbl.setColumnSettings("amount 3", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        tbl.BeginSection()
        ' Only the first three period amounts are printed, and only two levels of children below
        ' each top-level entry.
        For Each i In Me.UnifiedList 'lets not print the whole thing
            If i Is Nothing Then
                Console.WriteLine()
            Else

                If i.IsSectionHeader Then
                    tbl.EndSection()
                    tbl.Heading(New Object() {i.Name, i.Amount_1, i.Amount_2, i.Amount_3})
                    tbl.BeginSection()
                Else
                    tbl.Write(New Object() {i.Name, i.Amount_1, i.Amount_2, i.Amount_3})
                End If

                For Each j In i.Children
                    tbl.BeginSection()
                    tbl.Write(New Object() {j.Name, j.Amount_1, j.Amount_2, j.Amount_3})
                    For Each k In j.Children
                        tbl.BeginSection()
                        tbl.Write(New Object() {k.Name, k.Amount_1, k.Amount_2, k.Amount_3})
                        tbl.EndSection()
                    Next
                    tbl.EndSection()
                Next

            End If
        Next
    End Sub


    ''' <summary>
    ''' Call order fixes the order of sections in UnifiedList. Asset sections pass True for debit
    ''' minus credit, and all later sections pass False for credit minus debit.
    ''' </summary>
    Private Sub MakeUnifiedList()
        'ASSETS
        'add liquid assets
        Me.LiquidAssets = _makeSection("LIQUID ASSETS", Function(row As BalanceSheet) row.LiquidAssets, Function(row) row.LiquidAssetsTotal, True)
        'add current assets 
        Me.CurrentAssets = _makeSection("CURRENT ASSETS", Function(row As BalanceSheet) row.CurrentAssets, Function(row) row.CurrentAssetsTotal, True)
        'add fixed assets 
        Me.FixedAssets = _makeSection("FIXED ASSETS", Function(row As BalanceSheet) row.FixedAssets, Function(row) row.FixedAssetsTotal, True)

        ' Total rows pass no list function, so they carry header amounts only and have no child
        ' accounts.
        Me.TotalAssets = _makeSection("TOTAL ASSETS", Nothing, Function(row) row.AssetTotal, True)
        'LIABILITIES
        'add current liabilities 
        Me.CurrentLiabilities = _makeSection("CURRENT LIABILITIES", Function(row As BalanceSheet) row.CurrentLiabilities, Function(row) row.CurrentLiabilitiesTotal, False)
        'add long term liabilities 
        Me.LongTermLiabilities = _makeSection("LONG TERM LIABILITIES", Function(row As BalanceSheet) row.LongTermLiabilities, Function(row) row.LongTermLiabilitiesTotal, False)

        'add owners equity
        Me.OwnersEquity = _makeSection("OWNERS EQUITY", Function(row As BalanceSheet) row.OwnersEquity, Function(row) row.OwnersEquityTotal, False)

        Me.ProfitLoss = _makeSection("PROFIT OR LOSS", Function(rowB As BalanceSheet) rowB.infoComputedProfitLoss, Function(row) row.ComputedProfitLoss, False)

        ' No totalfunc is given, so this header carries only per-period end dates and its child
        ' rows carry the values.
        Me.Balance = _makeSection("RETAINED EARNINGS", Function(rowB As BalanceSheet) rowB.infoComputedRetainedEarnings, Nothing, False)

        Me.TotalLiabilites = _makeSection("TOTAL LIABILITES", Nothing, Function(row) row.LiabilitiesEquityTotal, False)

        ' The amount is the difference between total assets and liabilities plus equity, so 1000
        ' against 1000 gives 0 for a balanced period.
        Me.TotalLiabilitesEquity = _makeSection("TOTAL LIABILITES EQUITY", Nothing, Function(row) row.AssetTotal - row.LiabilitiesEquityTotal, False)

    End Sub

End Class

End Namespace
