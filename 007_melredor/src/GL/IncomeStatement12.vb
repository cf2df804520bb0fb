' Builds a multi-period income statement by computing one IncomeStatement per period, walking back
' from an end month, then merging them into a tree of StatementEntry rows whose Amounts,
' StartDates and EndDates are keyed by period index. The constructor fills Data first, and
' MakeUnifiedList then reads Data to add section headers in statement order. Each header carries
' per-period totals, and list-backed sections also get child rows built from period 0's account
' tree. Headings follow Granularity, Flatten and the zero-removal properties turn the tree into
' display lists, and a shared counter gives each entry the ID its children store as ParentID.
Imports System.ComponentModel
Imports AppCore

Namespace GL
Partial Public Class IncomeStatement12

    ''' <summary>
    ''' First day of the end month given to the constructor; month headings are produced relative to
    ''' it.
    ''' </summary>
    Public Property DateZero As Date
    Public Property BranchNo As Integer?

    ''' <summary>
    ''' Top-level section headers in the order MakeUnifiedList creates them; account rows hang below
    ''' as Children rather than appearing here.
    ''' </summary>
    Public Property UnifiedList As New List(Of StatementEntry)

    Public Property WithGP As Boolean = False
    ''' <summary>
    ''' After construction this holds the last period index (N - 1), not the period count, so every
    ''' loop runs "0 To NPeriods" inclusive.
    ''' </summary>
    Public Property NPeriods As Integer = 12
    Public Property Granularity As GranularityTypes

    ''' <summary>
    ''' Keyed by period index: 0 is the period ending in the end month, and higher indexes step
    ''' further back in time.
    ''' </summary>
    Public Data As New Dictionary(Of Integer, IncomeStatement)


    Public ReadOnly Property FlatUnifiedList As List(Of StatementEntry)
        Get
            ' Pre-order flattening, so each parent appears directly before its descendants.
            Return IncomeStatement12.Flatten(UnifiedList)
        End Get
    End Property

    Public ReadOnly Property FlatUnifiedListZeroRemoved As List(Of StatementEntry)
        Get
            Dim lst = IncomeStatement12.Flatten(UnifiedList)
            Dim remlist As New List(Of StatementEntry)
            For Each item In lst
                ' Section headers are kept even when every amount is zero, so the statement's
                ' structure stays visible.
                If item._AllZero = True And item.IsSectionHeader = False Then
                    remlist.Add(item)

                End If
            Next

            ' Removal is deferred to a second loop because removing from lst while enumerating it
            ' would throw. A removed parent's children were already listed separately and are only
            ' dropped if they are all-zero themselves.
            For Each item In remlist
                lst.Remove(item)
            Next

            Return lst

        End Get
    End Property


    Public ReadOnly Property UnifiedListZeroRemoved As List(Of StatementEntry)
        Get
            ' Works on a copy so that whatever _RemoveZero does to the list it receives leaves
            ' UnifiedList's own membership untouched.
            Dim lst As New List(Of StatementEntry)(UnifiedList)
            lst = StatementEntry._RemoveZero(lst)

            Return lst

        End Get
    End Property

    Public Sub New(ddx As MelreDorContext, pEndYear As Integer, pEndMonth As Integer, _branchno As Integer?,
                   Optional pLevel As Integer = 1000,
                   Optional cb As Action(Of Integer) = Nothing,
                   Optional cache As IDictionary(Of String, Object) = Nothing,
                   Optional _withgp As Boolean = False,
                   Optional N As Integer = 12,
                   Optional _granularity As GranularityTypes = GranularityTypes.Month)

        ' IDs restart at 1 for each statement built.
        _nextID = 0
        Me.WithGP = _withgp
        Me.DateZero = DateSerial(pEndYear, pEndMonth, 1)
        Me.BranchNo = _branchno
        ' For example, N = 12 gives NPeriods = 11 and periods 0 through 11.
        Me.NPeriods = N - 1
        Me.Granularity = _granularity

        For ix = 0 To NPeriods
            If cb IsNot Nothing Then
                ' Reports a 1-based progress count, since building each IncomeStatement is the
                ' slow step.
                cb.Invoke(ix + 1)
            End If

            Dim pEndDate As Date
            Dim pStartDate As Date
            If Me.Granularity = GranularityTypes.Month Then
                ' DateSerial rolls month underflow into earlier years. With pEndMonth 2 and ix 3,
                ' month -1 becomes November of the previous year.
                pEndDate = DateSerial(pEndYear, pEndMonth - ix, 1)
                pStartDate = AppCore.Utils.DateFirstDayOfMonth(pEndDate)
                pEndDate = AppCore.Utils.DateLastDayOfMonth(pEndDate)
            End If

            If Me.Granularity = GranularityTypes.Quarter Then
                pEndDate = DateSerial(pEndYear, pEndMonth, 1)
                'adjust to end of current quarter
                pEndDate = DateSerial(pEndDate.Year, pEndDate.GetQuarter * 3, 1)
                'get the end date of each quarter before the starting quarter
                pEndDate = pEndDate.AddMonths(-ix * 3)
                'get the first day of the first month of the quarter
                pStartDate = AppCore.Utils.DateFirstDayOfMonth(DateSerial(pEndDate.Year, pEndDate.Month - 2, 1))
                'get the last day of the last month of the quarter
                pEndDate = AppCore.Utils.DateLastDayOfMonth(DateSerial(pEndDate.Year, pEndDate.Month - 0, 1))
            End If


            If Me.Granularity = GranularityTypes.Year Then
                ' Each yearly period is a rolling twelve months ending in pEndMonth. With
                ' pEndMonth 6, it runs from month 7 of the prior year through month 6.
                pEndDate = DateSerial(pEndYear - ix, pEndMonth, 1)

                pEndDate = AppCore.Utils.DateLastDayOfMonth(pEndDate)
                pStartDate = AppCore.Utils.DateFirstDayOfMonth(pEndDate.AddMonths(-11))

            End If

            ' Each period is computed independently against the same branch, level and cache.
            Dim row As New IncomeStatement(pStartDate, pEndDate, _branchno, pLevel, cache, ddx, Nothing)
            Me.Data(ix) = row

        Next

        ' Must run after Data is complete, because sections read every period index and the
        ' account structure of Data(0).
        MakeUnifiedList()

        ' Headings are applied only after the whole tree exists, to the top-level entries in
        ' UnifiedList.
        If Me.Granularity = GranularityTypes.Month Then
            For Each statemententry In Me.UnifiedList
                statemententry.HeadingsFromStartDate_MonthYear(Me.DateZero)
            Next
        End If

        If Me.Granularity = GranularityTypes.Quarter Then
            For Each statemententry In Me.UnifiedList
                statemententry.Headings_Quarter()
            Next
        End If


        If Me.Granularity = GranularityTypes.Year Then
            For Each statemententry In Me.UnifiedList
                statemententry.Headings_MonthTo()
            Next
        End If


    End Sub

    ''' <summary>
    ''' Produces one point per period from entry.Amounts, dated by the matching EndDates key.
    ''' </summary>
    Public Function ConvertToChartPoints(entry As StatementEntry) As List(Of StatementChartDatapoint)
        Dim lst As New List(Of StatementChartDatapoint)

        Dim revAmount As Integer = 1
        ' Amounts are credit minus debit, so expense entries are flipped. A credit-minus-debit of
        ' -500 plots as 500.
        If entry.IsExpense = True Then
            revAmount = -1
        End If

        For Each kvp In entry.Amounts
            lst.Add(New StatementChartDatapoint(kvp.Value * revAmount, entry.EndDates(kvp.Key)))
        Next

        Return lst
    End Function


    ''' <summary>
    ''' thelist is passed ByRef through the recursion so every level appends to one shared result
    ''' list.
    ''' </summary>
    Public Shared Function Flatten(inlist As IEnumerable(Of StatementEntry),
                                   Optional ByRef thelist As List(Of StatementEntry) = Nothing) As List(Of StatementEntry)
        If thelist Is Nothing Then
            thelist = New List(Of StatementEntry)
        End If

        For Each rw In inlist
            thelist.Add(rw)
            ' Children is copied into a List before recursing, to match Flatten's parameter.
            Dim childlist As New List(Of StatementEntry)(rw.Children)
            Flatten(childlist, thelist)
        Next

        Return thelist
    End Function

    ''' <summary>
    ''' Finds an account in period p0 by searching the flattened account tree of the list
    ''' thelistfunc selects; returns the first match, or Nothing if there is none.
    ''' </summary>
    Private Function _getrow(p0 As Integer, accountno As Integer, thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount))) As sGLaccount
        Dim thelist = thelistfunc(Me.Data(p0))
        Dim flatlist = sGLaccount_Summary.Flatten(thelist)
        For Each item In flatlist
            If item.AccountNo = accountno Then
                Return item
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Recursively mirrors an account subtree as StatementEntry rows, pulling each account's
    ''' per-period amount by account number.
    ''' </summary>
    Private Function _makeStatementEntryFromsGLaccount(sectionName As String, row As sGLaccount,
                                                       thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount))) As StatementEntry
        Dim rw As New StatementEntry
        rw.ID = NextID()
        rw.AccountNo = row.AccountNo
        rw.Name = row.Name
        rw.FullName = row.CPath


        For ix = 0 To NPeriods
            ' The tree shape comes from period 0, and each period is looked up by AccountNo. The
            ' result is dereferenced directly, so every period's list is expected to contain each
            ' of period 0's accounts.
            rw.Amounts(ix) = _getrow(ix, row.AccountNo, thelistfunc).SumCreditMinDebit
            rw.EndDates(ix) = Data(ix).DateEnd
            rw.StartDates(ix) = Data(ix).DateStart
        Next

        ' An AccTypeSection of "X" marks the account as an expense, which drives the sign flip in
        ' ConvertToChartPoints.
        If row.AccTypeSection = "X" Then
            rw.IsExpense = True
        End If

        Dim pRW = rw

        For Each child In row.Children
            Dim r = _makeStatementEntryFromsGLaccount(sectionName, child, thelistfunc)
            r.ParentID = pRW.ID
            ' Applied after the child's own recursion, so a child always takes its parent's
            ' expense flag, whatever its own section code says.
            r.IsExpense = pRW.IsExpense
            rw.Children.Add(r)
        Next


        Return rw
    End Function

    ''' <summary>
    ''' Creates a section header with per-period totals from totalfunc and appends it to
    ''' UnifiedList, so the order of calls decides the statement order. It returns the header rather
    ''' than the last child built.
    ''' </summary>
    Private Function _makeSection(sectionName As String, ByVal thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount)),
                                  totalfunc As Func(Of IncomeStatement, Decimal), Optional IsExpense As Boolean = False) As StatementEntry
        Dim rw As New StatementEntry

        rw.ID = NextID()

        rw.IsSectionHeader = True
        rw.Name = sectionName

        For ix = 0 To NPeriods
            rw.Amounts(ix) = totalfunc(Data(ix))
            rw.EndDates(ix) = Data(ix).DateEnd
            rw.StartDates(ix) = Data(ix).DateStart
        Next
        rw.IsExpense = IsExpense
        Dim pRW = rw

        ' Only the header joins UnifiedList; account rows are reachable only through its Children.
        UnifiedList.Add(rw)

        ' Total-only sections such as Gross Profit have no list and therefore no children.
        If thelistfunc Is Nothing Then Return rw

        Dim thelist As BindingList(Of sGLaccount) = thelistfunc.Invoke(Data(0))
        For Each item In thelist
            ' rw is reused for each child, while pRW keeps hold of the header that gets returned.
            rw = _makeStatementEntryFromsGLaccount(sectionName, item, thelistfunc)

            rw.ParentID = pRW.ID
            ' Overrides any "X"-based flag so the whole section shares the header's expense flag.
            rw.IsExpense = IsExpense
            pRW.Children.Add(rw)
        Next


        Return pRW

    End Function

#Region "Linked Sales"
    ''' <summary>
    ''' Each of the three link searches is a linear scan of one period's links that returns the
    ''' first match, or Nothing.
    ''' </summary>
    Private Function _getlinkedsalesrow(p0 As Integer, accountno As Integer) As Gl_Sales_Cos_Link
        Dim thelist = Me.Data(p0).LinkedSalesCoSAccounts
        For Each item In thelist
            If item.salesaccountno = accountno Then
                Return item
            End If
        Next
        Return Nothing
    End Function

    Private Function _getlinkedcosrow(p0 As Integer, accountno As Integer) As Gl_Sales_Cos_Link
        Dim thelist = Me.Data(p0).LinkedSalesCoSAccounts
        For Each item In thelist
            If item.cosaccountno = accountno Then
                Return item
            End If
        Next
        Return Nothing
    End Function

    Private Function _getlinkedlinkrow(p0 As Integer, linkno As Integer) As Gl_Sales_Cos_Link
        Dim thelist = Me.Data(p0).LinkedSalesCoSAccounts
        For Each item In thelist
            If item.linkno = linkno Then
                Return item
            End If
        Next
        Return Nothing
    End Function

#End Region


    Private _nextID As Integer
    ''' <summary>
    ''' Pre-increment, so the first ID handed out is 1. The counter is not reset when
    ''' MakeUnifiedList is rerun, so IDs stay unique across rebuilds.
    ''' </summary>
    Private Function NextID() As Integer
        _nextID += 1
        Return _nextID
    End Function

    Public ReadOnly Property HasLinkedSales As Boolean
        Get
            ' Only period 0 is checked, so links that exist only in earlier periods do not create
            ' the linked section.
            Return Me.Data(0).LinkedSalesCoSAccounts.Count > 0
        End Get
    End Property

    Public Property GrossProfit As StatementEntry
    Public Property GrossProfitMargin As StatementEntry
    Public Property LinkedSales As StatementEntry

    Public Property Sales As StatementEntry
    Public Property CostOfSales As StatementEntry

    Public Property OperatingIncome As StatementEntry
    Public Property NonOperatingIncome As StatementEntry

    Public Property OperatingExpenses As StatementEntry

    Public Property NettOperatingProfit As StatementEntry

    Public Property NonOperatingExpenses As StatementEntry
    Public Property NettProfitBeforeTax As StatementEntry

    Public Property NettProfitMargin As StatementEntry

    Public Property IncomeTaxExpense As StatementEntry

    Public Property NettProfitAfterTax As StatementEntry


    Public Property LinkedSalesTotal As StatementEntry
    Public Property LinkedCostOfSalesTotal As StatementEntry

    ''' <summary>
    ''' Builds the sections in statement order. Linked sales (when period 0 has links) come first:
    ''' one group per link holding a "sales" and a "cos" line, the group showing sales less cost,
    ''' followed by the linked sales and linked cost totals. The margin rows are added WithGP.
    ''' </summary>
    Private Sub MakeUnifiedList()
        UnifiedList.Clear()

        If HasLinkedSales Then
            ' The header's total comes from IncomeStatement, while each group below it is computed
            ' here.
            LinkedSales = _makeSection("Linked Sales", Nothing, Function(row As IncomeStatement) row.LinkedSalesTotal + row.LinkedCostOfSalesTotal)
            ' Groups come from period 0's links; other periods are matched by linkno.
            For Each link In Data(0).LinkedSalesCoSAccounts
                Dim g As New StatementEntry With {.ID = NextID(), .ParentID = LinkedSales.ID, .Name = link.groupingdescription}
                Dim s As New StatementEntry With {.ID = NextID(), .ParentID = g.ID, .Name = link.SalesDescription, .Tag = "sales"}
                Dim c As New StatementEntry With {.ID = NextID(), .ParentID = g.ID, .Name = link.CosDescription, .Tag = "cos", .IsExpense = True}
                For ix = 0 To NPeriods
                    Dim l = _getlinkedlinkrow(ix, link.linkno)
                    ' A link missing from a period contributes 0 rather than failing.
                    s.Amounts(ix) = If(l Is Nothing, 0D, l.SalesTotal)
                    c.Amounts(ix) = If(l Is Nothing, 0D, l.CosTotal)
                    ' A group shows sales less cost. For example, sales 1000 and cost 600 give
                    ' 400.
                    g.Amounts(ix) = s.Amounts(ix) - c.Amounts(ix)
                    ' All three entries share the period's date range.
                    For Each e In {g, s, c}
                        e.EndDates(ix) = Data(ix).DateEnd
                        e.StartDates(ix) = Data(ix).DateStart
                    Next
                Next
                g.Children.Add(s)
                g.Children.Add(c)
                LinkedSales.Children.Add(g)
            Next
            LinkedSalesTotal = _makeSection("Linked Sales Total", Nothing, Function(row As IncomeStatement) row.LinkedSalesTotal)
            LinkedCostOfSalesTotal = _makeSection("Linked Cost of Sales Total", Nothing, Function(row As IncomeStatement) row.LinkedCostOfSalesTotal, True)
        End If

        ' From here on, each call appends one header to UnifiedList. Re-ordering these calls
        ' re-orders the statement.
        Sales = _makeSection("Sales", Function(row As IncomeStatement) row.SalesNL, Function(row As IncomeStatement) row.SalesNLTotal)
        CostOfSales = _makeSection("Cost of Sales", Function(row As IncomeStatement) row.CoSNL, Function(row As IncomeStatement) row.CoSNLTotal, True)
        GrossProfit = _makeSection("Gross Profit", Nothing, Function(row As IncomeStatement) row.GrossProfit)
        If WithGP Then GrossProfitMargin = _makeSection("Gross Profit %", Nothing, Function(row As IncomeStatement) row.GrossProfitMargin)

        OperatingIncome = _makeSection("Operating Income", Function(row As IncomeStatement) row.OperatingIncome, Function(row As IncomeStatement) row.OperatingIncomeTotal)
        OperatingExpenses = _makeSection("Operating Expenses", Function(row As IncomeStatement) row.OperatingExpense, Function(row As IncomeStatement) row.OperatingExpenseTotal, True)
        NettOperatingProfit = _makeSection("Nett Operating Profit", Nothing, Function(row As IncomeStatement) row.NettOperatingProfit)

        NonOperatingIncome = _makeSection("Non-Operating Income", Function(row As IncomeStatement) row.NonOperatingIncome, Function(row As IncomeStatement) row.NonOperatingIncomeTotal)
        NonOperatingExpenses = _makeSection("Non-Operating Expenses", Function(row As IncomeStatement) row.NonOperatingExpense, Function(row As IncomeStatement) row.NonOperatingExpenseTotal, True)

        NettProfitBeforeTax = _makeSection("Nett Profit Before Tax", Nothing, Function(row As IncomeStatement) row.NBPT_NettProfitBeforeTax)
        If WithGP Then NettProfitMargin = _makeSection("Nett Profit %", Nothing, Function(row As IncomeStatement) row.NettProfitMargin)
        IncomeTaxExpense = _makeSection("Income Tax Expenses", Function(row As IncomeStatement) row.IncomeTaxExpense, Function(row As IncomeStatement) row.IncomeTaxExpenseTotal, True)

        NettProfitAfterTax = _makeSection("Nett Profit After Tax", Nothing, Function(row As IncomeStatement) row.NettProfitAfterTax)
    End Sub

    Public Sub PrintToConsoleUnifiedList()

        ' Rebuilds UnifiedList and the section properties from Data before printing.
        MakeUnifiedList()

        Dim tb As New ConsoleTableBuilder("description",
                                             "amount 1",
                                             "amount 2",
                                             "amount 3")

        ' Only three amount columns are printed, taken from each entry's Amount_1 to Amount_3.
        tb.suppressHeader = True
        tb.setColumnSettings("description", 30, ConsoleTableBuilder.ConsoleTextColumnAlignment.Left, Nothing)
        tb.setColumnSettings("amount 1", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        tb.setColumnSettings("amount 2", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        tb.setColumnSettings("amount 3", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        tb.BeginSection()


        For Each section In Me.UnifiedList

            ' A header closes the previous group and opens a new one. This pairs with the
            ' BeginSection before the loop.
            If section.IsSectionHeader = True Then
                tb.EndSection()
                tb.Heading(section.Name, section.Amount_1, section.Amount_2, section.Amount_3)
                tb.BeginSection()
            Else
                tb.Write(section.Name, section.Amount_1, section.Amount_2, section.Amount_3)
            End If


            ' Only two levels below each section are written; deeper account rows do not appear in
            ' the console output.
            For Each sl1 In section.Children
                tb.BeginSection()
                tb.Write(sl1.Name, sl1.Amount_1, sl1.Amount_2, sl1.Amount_3)
                For Each sl2 In sl1.Children
                    tb.BeginSection()

                    tb.Write(sl2.Name, sl2.Amount_1, sl2.Amount_2, sl2.Amount_3)

                    tb.EndSection()
                Next


                tb.EndSection()
            Next

        Next

    End Sub


End Class
End Namespace
