' Builds an income statement laid out in columns: column 0 covers all projects and each further
' column covers one project, each backed by its own IncomeStatement over the same period and
' level. The constructor fills Data first, then MakeUnifiedList turns each statement section into
' a header StatementEntry with per-column totals and nests account rows under it, looking each
' account up by number in every column's statement. Captions are then stamped onto the top-level
' entries. The flat and zero-removed views and the console printer all read UnifiedList, so they
' only hold rows after construction. Scorecard prints entries in a fixed table of three amounts.
Imports System.ComponentModel

Imports AppCore

Imports melredor.Common

Imports melredor.GL.IncomeStatement12

Namespace GL

    ''' <summary>
    ''' An IncomeStatement for multiple projects AND a combined total.
    ''' </summary>
    Public Class IncomeStatementWithProjectBreakdown

        ''' <summary>
        ''' Keyed by column index: 0 is the all-projects statement, and 1 onward is one per project,
        ''' in the order the C_Projects were returned. Every loop over columns runs from 0 to
        ''' Count-1, so the keys must stay contiguous.
        ''' </summary>
        Public Data As New Dictionary(Of Int32, IncomeStatement)

        Public Sub New(ddx As MelreDorContext,
                       pStart As Date,
                       pEnd As Date,
                       Optional pLevel As Int32 = 1000,
                       Optional cb As Action(Of Int32) = Nothing,
                       Optional cache As IDictionary(Of String, Object) = Nothing)

            Dim l_projects As MelreDorBindingList(Of C_Projects) = ddx.All(Of C_Projects)()
            ' Maps a column index to its project so captions can be set after the sections are
            ' built; column 0 has no entry, which is why the caption loop starts at 1.
            Dim p_ix As Dictionary(Of Int32, C_Projects) = New Dictionary(Of Int32, C_Projects)

            'the basic data table. 
            Dim n As Int32 = 0
            Dim tmp_stm As IncomeStatement

            ' Built with no project number, so it spans all projects; it is also the source of the
            ' account rows that every section lists.
            Root = New IncomeStatement(pStart, pEnd, , pLevel, cache, ddx)

            Data(n) = Root
            n += 1

            'Get the y-breakdown
            For Each tmp_proj As C_Projects In l_projects
                ' Same period, level, cache and context as Root, filtered to this project's
                ' number. With three projects, Data ends with keys 0 to 3.
                tmp_stm = New IncomeStatement(pStart, pEnd, , pLevel, cache, ddx, tmp_proj.projectno)
                Data(n) = tmp_stm

                p_ix(n) = tmp_proj
                n += 1
            Next

            'Apply the headings,
            MakeUnifiedList()

            'Put the py headings in too - "All" for 0, projectnames for 1..n
            For Each tmp_sen As StatementEntry In Me.UnifiedList
                ' Only the top-level entries in UnifiedList, which are the section headers, get
                ' captions here; the nested account rows are not touched.
                tmp_sen.Captions(0) = "All"

                For nCol As Int32 = 1 To Me.Data.Count - 1
                    tmp_sen.Captions(nCol) = p_ix(nCol).project_name
                Next

            Next

        End Sub

        ''' <summary>
        ''' Builds one row for an account and, recursively, its children. Each column's amount is
        ''' found by account number in that column's statement, so an account absent from a project
        ''' shows 0 there: if account 4000 has 500 in Root and no row in project 2, column 0 reads
        ''' 500 and column 2 reads 0.
        ''' </summary>
        Private Function _makeStatementEntryFromsGLaccount(sectionName As String,
                                                  row As sGLaccount,
                                                  thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount))) As StatementEntry

            Dim tmp_se As New StatementEntry()

            ' The ID is taken before the children are built, so IDs are handed out parent first,
            ' depth first.
            tmp_se.ID = NextID()
            tmp_se.AccountNo = row.AccountNo
            tmp_se.Name = row.Name
            tmp_se.FullName = row.CPath

            For nCol As Int32 = 0 To Me.Data.Count - 1
                Dim tmp_row As sGLaccount = _getrow(nCol, row.AccountNo, thelistfunc)
                tmp_se.Amounts(nCol) = If(tmp_row Is Nothing, 0, tmp_row.SumCreditMinDebit)
                tmp_se.EndDates(nCol) = _
                    Me.Data(nCol).DateEnd
                tmp_se.StartDates(nCol) = _
                    Me.Data(nCol).DateStart
            Next

            'marking children of expenses as expenses
            If row.AccTypeSection = "X" Then
                tmp_se.IsExpense = True
            End If

            Dim parent As StatementEntry = tmp_se
            Dim new_child As StatementEntry
            For Each tmp_sGL As sGLaccount In row.Children
                new_child = _makeStatementEntryFromsGLaccount(sectionName, tmp_sGL, thelistfunc)
                new_child.ParentID = parent.ID
                ' Children copy the parent's flag as it stands now; _makeSection later overwrites
                ' only the top-level row, so descendants keep the value set here.
                new_child.IsExpense = parent.IsExpense
                tmp_se.Children.Add(new_child)
            Next

            Return tmp_se

        End Function

        ''' <summary>
        ''' Searches the flattened tree of the chosen column's list, so nested accounts match as
        ''' well as top-level ones. The first row with the account number wins, and Nothing means
        ''' that column has no such account.
        ''' </summary>
        Private Function _getrow(p0 As Int32, accountno As Int32,
                              thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount))) As sGLaccount

            Dim a As BindingList(Of sGLaccount) =
                thelistfunc.Invoke(Data(p0))

            For Each tmp_sGL As sGLaccount In sGLaccount_Summary.Flatten(a)
                If tmp_sGL.AccountNo = accountno Then
                    Return tmp_sGL
                End If
            Next

            'default.
            Return Nothing
        End Function


        ''' <summary>
        ''' Adds a section header whose per-column amounts come from totalfunc, then, unless
        ''' thelistfunc is Nothing, hangs the account rows under it. The rows come from column 0
        ''' only, so an account that appears in a project's statement but not in Root gets no row.
        ''' </summary>
        Private Function _makeSection(sectionName As String,
                                      thelistfunc As Func(Of IncomeStatement, BindingList(Of sGLaccount)),
                              totalfunc As Func(Of IncomeStatement, Decimal),
                              Optional IsExpense As Boolean = False) As StatementEntry

            Dim tmp_se_parent As New StatementEntry
            With tmp_se_parent
                .ID = NextID()
                .IsSectionHeader = True
                .Name = sectionName

                For nCol As Int32 = 0 To Me.Data.Count - 1
                    .Amounts(nCol) = totalfunc.Invoke(Me.Data(nCol))
                    .EndDates(nCol) = Me.Data(nCol).DateEnd
                    .StartDates(nCol) = Me.Data(nCol).DateStart
                Next

                .IsExpense = IsExpense


            End With

            'add the section.
            Me.UnifiedList.Add(tmp_se_parent)

            ' Subtotal sections such as Gross Profit and the Nett Profit lines pass Nothing, so
            ' they carry only their header amounts.
            If thelistfunc Is Nothing Then Return tmp_se_parent

            Dim l_SL As BindingList(Of sGLaccount) = thelistfunc.Invoke(Me.Data(0))

            'and the list of ALL THE ROWS...
            For Each row As sGLaccount In l_SL
                Dim tmp_se As StatementEntry = _makeStatementEntryFromsGLaccount(sectionName, row, thelistfunc)
                tmp_se.ParentID = tmp_se_parent.ID

                tmp_se.IsExpense = IsExpense

                tmp_se_parent.Children.Add(tmp_se)
            Next

            Return tmp_se_parent

        End Function

        ''' <summary>
        ''' Shared by every entry this instance builds and never reset, so IDs stay unique even if
        ''' MakeUnifiedList runs again; the first ID issued is 1.
        ''' </summary>
        Private _nextID As Int32 = 0

        Private Function NextID() As Int32
            _nextID += 1
            Return _nextID
        End Function

        Private Sub MakeUnifiedList()

            ' Must run after Data is filled, because every section reads Data.Count columns. The
            ' calls below fix the order of the eleven headers in UnifiedList, which is also the
            ' print order.
            UnifiedList.Clear()

            Sales = _makeSection("Sales", Function(row As IncomeStatement) row.SalesNL, Function(row As IncomeStatement) row.SalesNLTotal)
            CostOfSales = _makeSection("Cost of Sales", Function(row As IncomeStatement) row.CoSNL, Function(row As IncomeStatement) row.CoSNLTotal, True)
            GrossProfit = _makeSection("Gross Profit", Nothing, Function(row As IncomeStatement) row.GrossProfit)

            OperatingIncome = _makeSection("Operating Income", Function(row As IncomeStatement) row.OperatingIncome, Function(row As IncomeStatement) row.OperatingIncomeTotal)
            OperatingExpenses = _makeSection("Operating Expenses", Function(row As IncomeStatement) row.OperatingExpense, Function(row As IncomeStatement) row.OperatingExpenseTotal, True)
            NettOperatingProfit = _makeSection("Nett Operating Profit", Nothing, Function(row As IncomeStatement) row.NettOperatingProfit)

            NonOperatingIncome = _makeSection("Non-Operating Income", Function(row As IncomeStatement) row.NonOperatingIncome, Function(row As IncomeStatement) row.NonOperatingIncomeTotal)
            NonOperatingExpenses = _makeSection("Non-Operating Expenses", Function(row As IncomeStatement) row.NonOperatingExpense, Function(row As IncomeStatement) row.NonOperatingExpenseTotal, True)

            NettProfitBeforeTax = _makeSection("Nett Profit Before Tax", Nothing, Function(row As IncomeStatement) row.NBPT_NettProfitBeforeTax)
            IncomeTaxExpense = _makeSection("Income Tax Expenses", Function(row As IncomeStatement) row.IncomeTaxExpense, Function(row As IncomeStatement) row.IncomeTaxExpenseTotal, True)

            NettProfitAfterTax = _makeSection("Nett Profit After Tax", Nothing, Function(row As IncomeStatement) row.NettProfitAfterTax)

        End Sub

        Public Property UnifiedList As New List(Of StatementEntry)

        Public Root As IncomeStatement

        Public Property GrossProfit As StatementEntry
        Public Property GrossProfitMargin As StatementEntry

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
        ''' A view of the UnifiedList
        ''' </summary>
        Public Sub PrintToConsoleUnifiedList()

            Dim ctb As New ConsoleTableBuilder({"Description"})
            ctb.suppressHeader = False

            ' Column headings are taken from the first entry's captions, so the list must not be
            ' empty; First throws on an empty list.
            Dim s As StatementEntry = UnifiedList.First

            For Each col As String In s.Captions.Values
                With ctb.AddColumn(col)
                    .Alignment = ConsoleTableBuilder.ConsoleTextColumnAlignment.Right
                    .FormatString = "{0:n2}"
                    .Length = 8
                End With
            Next

            ctb.setColumnSettings("Description", 40, , )

            ctb.WriteHeader()

            ctb.BeginSection()
            For Each s In UnifiedList
                ' A section header closes the current section, prints as a heading and opens a
                ' fresh section for what follows.
                If s.IsSectionHeader Then
                    ctb.EndSection()
                    ctb.Heading(s.NameAndAmounts)
                    ctb.BeginSection()
                Else
                    ctb.Write(s.NameAndAmounts)
                End If

                ' Only two levels below each entry are printed, each wrapped in its own section;
                ' deeper accounts do not appear in this view.
                For Each subsection As StatementEntry In s.Children

                    ctb.BeginSection()

                    ctb.Write(subsection.NameAndAmounts)
                    For Each sss As StatementEntry In subsection.Children

                        ctb.BeginSection()
                        ctb.Write(sss.NameAndAmounts)
                        ctb.EndSection()

                    Next

                    ctb.EndSection()

                Next

            Next

        End Sub

        Public ReadOnly Property FlatUnifiedList As List(Of StatementEntry)
            Get
                Return IncomeStatement12.Flatten(Me.UnifiedList)
            End Get
        End Property

        Public ReadOnly Property FlatUnifiedListZeroRemoved As List(Of StatementEntry)
            Get
                Dim tmp_l As List(Of StatementEntry) = IncomeStatement12.Flatten(Me.UnifiedList)
                Dim tmp_s As List(Of StatementEntry) = New List(Of StatementEntry)

                ' Zero rows are gathered first and removed afterwards, because removing from tmp_l
                ' inside its own For Each would throw. Section headers stay even when all their
                ' amounts are zero. Because the list is flat, a zero parent is dropped while its
                ' non-zero children remain.
                For Each tmp_se As StatementEntry In tmp_l
                    If tmp_se._AllZero And Not tmp_se.IsSectionHeader Then
                        tmp_s.Add(tmp_se)
                    End If
                Next

                For Each x In tmp_s
                    tmp_l.Remove(x)
                Next

                Return tmp_l
            End Get
        End Property


        Public ReadOnly Property UnifiedListZeroRemoved As List(Of StatementEntry)
            Get
                ' Copying into a new list keeps list changes made by _RemoveZero from reaching
                ' UnifiedList; the entries themselves are shared.
                Dim tmp_l As New List(Of StatementEntry)(Me.UnifiedList)
                tmp_l = StatementEntry._RemoveZero(tmp_l)
                Return tmp_l
            End Get
        End Property


    End Class

    ''' <summary>
    ''' Prints UnifiedList as a table with a description and three amounts, with no header row.
    ''' </summary>
    Public Class Scorecard

        Private Property UnifiedList As List(Of StatementEntry)

        Public Sub PrintToConsole()

            Dim ctb As ConsoleTableBuilder

            Console.WriteLine("Scorecard")
            Console.WriteLine("--------------")

            ctb = New ConsoleTableBuilder({"description", "amount 1", "amount 2", "amount 3"})
            ctb.suppressHeader = True
            ctb.setColumnSettings("description", 35, , )
            ctb.setColumnSettings("amount 1", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
            ctb.setColumnSettings("amount 2", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
            ctb.setColumnSettings("amount 3", 8, ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")

            ctb.BeginSection()
            For Each s As StatementEntry In UnifiedList
                ' A Nothing entry prints as a blank line and acts as a spacer between groups.
                If s Is Nothing Then
                    Console.WriteLine()
                Else
                    ' Headers are written with the same four values as rows, but between an
                    ' EndSection and a BeginSection, so they stand apart from the rows around
                    ' them.
                    If s.IsSectionHeader Then
                        ctb.EndSection()
                        ctb.Write({s.Name, s.Amount_1, s.Amount_2, s.Amount_3})
                        ctb.BeginSection()
                    Else
                        ctb.Write({s.Name, s.Amount_1, s.Amount_2, s.Amount_3})
                    End If
                End If
            Next

        End Sub

    End Class


End Namespace
