' Builds a general-ledger account tree with debit and credit totals for a date range, and offers
' helpers to filter, sort, search and sum that tree. Run picks one of four summary queries by
' branch, project or whole-month range, caches the raw rows and the sales/COS link records in an
' optional dictionary, and writes account totals onto the link records. It then builds two trees,
' one from every row and one from the rows matching no link, trims both to a depth and stores the
' grand totals. The helper methods only read trees that Run has already stored, so Run must be
' called first. sGLaccountMonth bundles twelve per-month account objects and exposes each month's
' credit-minus-debit figures.
Imports System.ComponentModel
Imports AppCore.Utils
Namespace GL
Public Class sGLaccount_Summary

    ''' <summary>
    ''' Set only by Run, as the sum over the top-level accounts of the full tree; SumDebitCredit is
    ''' debit minus credit, so debits 900 and credits 400 give 500.
    ''' </summary>
    Public Property SumDebit As Decimal
    Public Property SumCredit As Decimal
    Public Property SumDebitCredit As Decimal
    ''' <summary>
    ''' Accounts in the GL Structure
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Accounts As BindingList(Of sGLaccount)
    ''' <summary>
    ''' Accounts in the GL Structure not linked to sales-cos
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AccountsNotLinked As BindingList(Of sGLaccount)

    ''' <summary>
    ''' Accounts in the gl_sales_cos_link
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LinkedSalesCOSAccounts As BindingList(Of Gl_Sales_Cos_Link)

    ''' <summary>
    ''' Read by Run, so set these before calling it; a branch number takes precedence and the
    ''' project number is then ignored.
    ''' </summary>
    Public Property branchno As Integer? = Nothing
    Public Property projectno As Integer? = Nothing

    ''' <summary>
    ''' Holds the dictionary passed to the last Run; inside Run the same-named parameter is used, so
    ''' assigning this property beforehand has no effect on lookups.
    ''' </summary>
    Public Property cache As IDictionary(Of String, Object) = Nothing
    Public Property StartDate As Date
    Public Property EndDate As Date
    ''' <summary>
    ''' Uses the given context when supplied, otherwise creates one. Level is the tree depth kept
    ''' after trimming; the default of 1000 keeps every level of any tree shallower than that.
    ''' </summary>
    Public Sub Run(ByVal sDate As Date, ByVal eDate As Date, Optional ByVal level As Integer = 1000, Optional ByVal cache As IDictionary(Of String, Object) = Nothing, Optional ByVal oddx As MelreDorContext = Nothing)
        StartDate = sDate
        EndDate = eDate

        Dim odd As MelreDorContext
        If oddx IsNot Nothing Then
            odd = oddx
        Else
            odd = melredor.Main.newMelreDorContext
        End If

        Me.cache = cache
        ' Zero or a negative level becomes 1, which collapses every top-level account into its own
        ' totals.
        If level <= 0 Then level = 1

        Dim l As New MelreDorBindingList(Of Queries.gl_sum_range)

        ' The key includes dates, branch, project and level, so a run differing in any of these
        ' reads and writes a separate cache entry.
        Dim cachekey As String = cachekeybuild("sGLaccount_Summary", "qryResult", sDate, eDate, branchno, level, projectno)
        If cache IsNot Nothing AndAlso cache.ContainsKey(cachekey) Then
            l = cache.Item(cachekey)
        Else
            'Modified 26/07/2011 to use branchno paramerter
            If Me.branchno Is Nothing Then
                ' Project, month and branch results are copied row by row into gl_sum_range
                ' objects so that all branches yield the same row type.
                If Me.projectno IsNot Nothing Then
                    Dim qry As New Queries.gl_sum_range_project_qry(odd, sDate, eDate, projectno)
                    qry.Run()
                    For Each r In qry.List
                        Dim x As New Queries.gl_sum_range
                        odd.TransferFrom(x, r, odd)
                        l.Add(x)
                    Next
                Else
                    ' Whole-month check: 1 March to 31 May uses the month query, while 1 March to
                    ' 30 May falls through to the general range query.
                    If (DateFirstDayOfMonth(sDate) = sDate And DateLastDayOfMonth(eDate) = eDate) Then
                        'DOING a whole month.

                        Dim qry As New Queries.gl_sum_range_month_qry(odd, sDate, eDate)
                        qry.Run()
                        For Each r In qry.List
                            Dim x As New Queries.gl_sum_range
                            odd.TransferFrom(x, r, odd)
                            l.Add(x)
                        Next

                    Else
                        Dim qry As New Queries.gl_sum_range_qry(odd, sDate, eDate)
                        qry.Run()
                        ' Only this branch takes the query's list directly rather than copying
                        ' rows.
                        l = qry.List
                    End If
                End If
            Else
                Dim qry As New Queries.gl_sum_range_branch_qry(odd, sDate, eDate, branchno)
                qry.Run()
                For Each r In qry.List
                    Dim x As New Queries.gl_sum_range
                    odd.TransferFrom(x, r, odd)
                    l.Add(x)
                Next
            End If
            If cache IsNot Nothing Then
                ' The cached list holds the same row objects later handed to populate and to the
                ' not-linked list.
                cache(cachekey) = l
            End If
        End If

        Dim sumd = 0D
        Dim sumc = 0D


        Dim linkedsales As MelreDorBindingList(Of Gl_Sales_Cos_Link)

        ' The link records are loaded without any date or branch filter, yet are cached under a
        ' key that includes them.
        cachekey = cachekeybuild("linkedsales", "sGLaccount_Summary", "qryResult", sDate, eDate, branchno, level, projectno)
        If cache IsNot Nothing AndAlso cache.ContainsKey(cachekey) Then
            linkedsales = cache.Item(cachekey)
        Else
            Dim linksq As New MelreDorQuery(Of Gl_Sales_Cos_Link)(odd)
            linksq.Run()
            linkedsales = linksq.List
            If cache IsNot Nothing Then
                cache(cachekey) = linkedsales
            End If
        End If


        Dim accs As BindingList(Of sGLaccount) = populate(l, level)

        ' Only top-level entries are summed, so each account's SumDebit must already include its
        ' children for the grand total to cover the whole tree.
        For Each row In accs
            sumd += row.SumDebit
            sumc += row.SumCredit
        Next

        Dim notlinkedsales As New MelreDorBindingList(Of Queries.gl_sum_range)
        For Each row In l
            Dim islinked As Boolean = False
            For Each x In linkedsales
                '01 sep 11. BEcoming over complicated. Code below is exactly the same as base code.
                If x.salesaccountno.HasValue AndAlso row.accountno.HasValue AndAlso x.salesaccountno.Value = row.accountno.Value Then
                    ' Sales side is credit minus debit: credit 500 and debit 100 give a SalesTotal
                    ' of 400. Every link naming this account is updated, and because these records
                    ' may come from the cache, the totals of the latest run overwrite earlier
                    ' ones.
                    x.SalesTotal = row.credit - row.debit
                    x.SalesDescription = row.description
                    islinked = True
                End If
                If x.cosaccountno.HasValue AndAlso row.accountno.HasValue AndAlso x.cosaccountno.Value = row.accountno.Value Then
                    ' COS side is the reverse sign: debit 300 and credit 50 give a CosTotal of
                    ' 250.
                    x.CosTotal = row.debit - row.credit
                    x.CosDescription = row.description
                    islinked = True
                End If
            Next
            ' Rows matched on either side of any link are left out of AccountsNotLinked. That tree
            ' is built from the remaining rows.
            If Not islinked Then
                notlinkedsales.Add(row)
            End If
        Next

        ' Rows whose parent was linked but who are not themselves linked have no parent in this
        ' subset and are left out of the second tree unless their parent number is null or zero.
        Dim accnotlinked As BindingList(Of sGLaccount) = populate(notlinkedsales, level)

        ' The public lists are assigned only at the end, so they stay Nothing or keep the previous
        ' run's values if an earlier step throws.
        LinkedSalesCOSAccounts = linkedsales
        Me.Accounts = accs
        Me.AccountsNotLinked = accnotlinked

        SumCredit = sumc
        SumDebit = sumd
        SumDebitCredit = sumd - sumc

    End Sub

    ''' <summary>
    ''' Recursively attaches every row whose parent number equals this account's number. The parent
    ''' numbers must form a tree, because a cycle would recurse without end. Child accounts get only
    ''' the type code, not the type description, section or sorter.
    ''' </summary>
    Private Sub populatechild(ByRef allByParent As Dictionary(Of Integer, List(Of melredor.Queries.gl_sum_range)), _
                              ByRef parent As sGLaccount)

        If allByParent.ContainsKey(parent.AccountNo) Then

            For Each row In allByParent(parent.AccountNo)
                Dim x As New sGLaccount
                x.Name = row.description
                x.Debit = row.debit
                x.Credit = row.credit
                x.RawDebit = row.debit
                x.RawCredit = row.credit
                x.AccountNo = row.accountno
                x.ParentAccountNo = row.parentaccno
                x.CPath = row.c_path
                x.AccTypeCode = row.acctype
                x.AddionalAccountCode = row.accountcode
                parent.Children.Add(x)
                populatechild(allByParent, x)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Groups rows by parent number, builds top-level accounts from the group under key 0, grows
    ''' each subtree and then trims the result to the requested depth.
    ''' </summary>
    Private Function populate(ByVal l As MelreDorBindingList(Of Queries.gl_sum_range), ByVal level As Integer) As BindingList(Of sGLaccount)
        Dim bl As New BindingList(Of sGLaccount)
        Dim allByParent As New Dictionary(Of Integer, List(Of Queries.gl_sum_range))
        For Each row In l
            Dim parentacc As Integer
            ' A null parent and a parent of 0 both land under key 0, so both kinds of row become
            ' top-level accounts.
            If row.parentaccno IsNot Nothing Then
                parentacc = CInt(row.parentaccno)
            Else
                parentacc = 0
            End If


            If Not allByParent.ContainsKey(parentacc) Then
                allByParent(parentacc) = New List(Of Queries.gl_sum_range)
            End If
            allByParent(parentacc).Add(row)

        Next

        ' An empty list, or one where every row has a parent, has no key 0 and gives no
        ' top-level accounts.
        Dim top As New List(Of Queries.gl_sum_range)
        If allByParent.ContainsKey(0) Then top = allByParent(0)

        ' Top-level rows carry type description, section and sorter; a row with no type is
        ' labelled "No Account Type" and gets no type code, so code-based filters skip it.
        For Each row In top
            Dim x As New sGLaccount
            x.Name = row.description
            x.CPath = row.c_path
            x.Debit = row.debit
            x.Credit = row.credit
            x.RawDebit = row.debit
            x.RawCredit = row.credit
            x.AccountNo = row.accountno
            If row.acctype IsNot Nothing Then
                x.AccType = row.acctype_description
                x.AccTypeCode = row.acctype
                x.AccTypeSection = row.acctype_accountingtype
                x.Sorter = coalesce(row.acctype_sorter, 0)
                x.AddionalAccountCode = row.accountcode
            Else
                x.AccType = "No Account Type"
            End If
            bl.Add(x)
            populatechild(allByParent, x)
            ' Calc runs only after the whole subtree is attached, so any totals it computes can
            ' see every descendant.
            x.Calc()
        Next

        ' Trimming comes after Calc so that collapsed nodes can take their subtree sums.
        trimtolevel(bl, level)

        Return bl

    End Function

    ''' <summary>
    ''' Top-level accounts are level 1. At the target level an account's own Debit and Credit are
    ''' replaced by its subtree sums and its children are dropped. With level 2, each top-level
    ''' account keeps its children, and those children absorb and lose their own descendants.
    ''' </summary>
    Private Sub _tchild(ByVal child As sGLaccount, ByVal clevel As Integer, ByVal targetlevel As Integer)
        If clevel >= targetlevel Then
            child.Debit = child.SumDebit
            child.Credit = child.SumCredit
            child.Children.Clear()
        Else
            For Each c In child.Children
                _tchild(c, clevel + 1, targetlevel)
            Next
        End If
    End Sub
    Private Sub trimtolevel(ByRef l As BindingList(Of sGLaccount), ByVal level As Integer)
        For Each child In l
            _tchild(child, 1, level)
        Next
    End Sub


    ''' <summary>
    ''' These overloads wrap their arguments in a list and defer to the list version.
    ''' </summary>
    Public Function byType(ByVal typ As String) As BindingList(Of sGLaccount)
        Dim typs As New List(Of String)
        typs.Add(typ)
        Return byType(typs)
    End Function
    Public Function byType(ByVal typs() As String) As BindingList(Of sGLaccount)
        Dim typsl As New List(Of String)(typs)
        Return byType(typsl)
    End Function

    Public Function byTypeSortByName(ByVal ParamArray typs() As String) As BindingList(Of sGLaccount)
        Dim typsl As New List(Of String)(typs)
        Return SortByName(byType(typsl))
    End Function

    ''' <summary>
    ''' Matches only top-level accounts by type code; the result is sorted by name at every depth.
    ''' </summary>
    Public Function byType(ByVal atypes As List(Of String)) As BindingList(Of sGLaccount)
        Dim l As New BindingList(Of sGLaccount)
        For Each row In Accounts
            If atypes.Contains(row.AccTypeCode) Then
                l.Add(row)
            End If
        Next


        Return SortByName(l)
    End Function


    ''' <summary>
    ''' Depth-first search over the whole tree, returning the first account with the number, or
    ''' Nothing. Children removed by trimming cannot be found.
    ''' </summary>
    Public Function GetByAccountno(ByVal accountno As Integer) As sGLaccount
        For Each row In Flatten(Accounts)
            If row.AccountNo = accountno Then
                Return row
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Orders by Name and replaces each account's Children with a sorted copy, so the shared
    ''' account objects stay re-sorted after the call.
    ''' </summary>
    Public Function SortByName(ByVal inlist As BindingList(Of sGLaccount)) As BindingList(Of sGLaccount)
        Dim sl As List(Of sGLaccount) = inlist.OrderBy(Function(row) row.Name).ToList()
        For Each row In sl
            row.Children = SortByName(row.Children)
        Next
        Return New BindingList(Of sGLaccount)(sl)
    End Function

    ''' <summary>
    ''' Same as the list overload of byType, but over the tree of accounts that matched no sales/COS
    ''' link.
    ''' </summary>
    Public Function byTypeNotLinked(ByVal ParamArray atypes() As String) As BindingList(Of sGLaccount)
        Dim l As New BindingList(Of sGLaccount)
        For Each row In AccountsNotLinked
            If atypes.Contains(row.AccTypeCode) Then
                l.Add(row)
            End If
        Next


        Return SortByName(l)
    End Function

    ''' <summary>
    ''' These sums cover only the accounts in the given list, not their children separately, relying
    ''' on each account's own subtree totals.
    ''' </summary>
    Public Function SumListDebitMinCredit(ByVal bl As BindingList(Of sGLaccount)) As Decimal
        Dim t As Decimal = 0
        For Each row In bl
            t += row.SumDebitMinCredit
        Next
        Return t
    End Function
    Public Function SumListCreditMinDebit(ByVal bl As BindingList(Of sGLaccount)) As Decimal
        Dim t As Decimal = 0
        For Each row In bl
            t += row.SumCreditMinDebit
        Next
        Return t
    End Function
    ''' <summary>
    ''' Credit and debit sums use the raw subtree figures rather than the Debit and Credit values
    ''' that trimming overwrote.
    ''' </summary>
    Public Function SumListCredit(ByVal bl As BindingList(Of sGLaccount)) As Decimal
        Dim t As Decimal = 0
        For Each row In bl
            t += row.RawSumCredit
        Next
        Return t
    End Function
    Public Function SumListDebit(ByVal bl As BindingList(Of sGLaccount)) As Decimal
        Dim t As Decimal = 0
        For Each row In bl
            t += row.RawSumDebit
        Next
        Return t
    End Function

    Public Delegate Function fltrd(ByVal row As sGLaccount) As Boolean

    ''' <summary>
    ''' Filters in place, dropping rows for which the predicate returns False along with their whole
    ''' subtrees, then filters the children of the survivors; the same list instance is returned.
    ''' </summary>
    Public Function FilterList(ByVal bl As BindingList(Of sGLaccount), ByVal fltr As fltrd) As BindingList(Of sGLaccount)
        Dim hold As New List(Of sGLaccount)
        For Each row In bl
            If Not fltr.Invoke(row) Then
                hold.Add(row)
            End If
        Next
        ' Removals are collected first because removing from the list while enumerating it would
        ' throw.
        For Each row In hold
            bl.Remove(row)
        Next
        For Each row In bl
            row.Children = FilterList(row.Children, fltr)
        Next
        Return bl
    End Function

    ''' <summary>
    ''' Pre-order flattening: each account is added before its descendants, all into the one list
    ''' passed down by reference.
    ''' </summary>
    Public Shared Function Flatten(ByVal inlist As IEnumerable(Of sGLaccount), Optional ByRef thelist As List(Of sGLaccount) = Nothing) As List(Of sGLaccount)
        If thelist Is Nothing Then
            thelist = New List(Of sGLaccount)
        End If
        For Each acc In inlist
            thelist.Add(acc)
            ' Children are copied into a new list before recursing, so the enumeration runs over a
            ' snapshot of each Children list.
            Dim l As New List(Of sGLaccount)(acc.Children)

            Flatten(l, thelist)
        Next
        Return thelist
    End Function

End Class


''' <summary>
''' Holds one account object per month; Month1 supplies name, number, parent and path, so it must be
''' set before those properties are read.
''' </summary>
Public Class sGLaccountMonth
    Public Month1 As sGLaccount
    Public Month2 As sGLaccount
    Public Month3 As sGLaccount
    Public Month4 As sGLaccount
    Public Month5 As sGLaccount
    Public Month6 As sGLaccount
    Public Month7 As sGLaccount
    Public Month8 As sGLaccount
    Public Month9 As sGLaccount
    Public Month10 As sGLaccount
    Public Month11 As sGLaccount
    Public Month12 As sGLaccount

    Public ReadOnly Property Name As String
        Get
            Return Month1.Name
        End Get
    End Property

    Public ReadOnly Property AccountNo As Integer
        Get
            Return Month1.AccountNo
        End Get
    End Property

    Public ReadOnly Property ParentAccountNo As Integer?
        Get
            Return Month1.ParentAccountNo
        End Get
    End Property

    Public ReadOnly Property CPath As String
        Get
            Return Month1.CPath
        End Get
    End Property

    ''' <summary>
    ''' Each M-property passes its month's account here and returns that account's
    ''' credit-minus-debit value, either for the account alone or summed over its subtree; an unset
    ''' month slot makes the property throw.
    ''' </summary>
    Private Function _CreditMinDebit(ByVal acc As sGLaccount) As Decimal
        Return acc.CreditMinDebit
    End Function
    Private Function _SumCreditMinDebit(ByVal acc As sGLaccount) As Decimal
        Return acc.SumCreditMinDebit
    End Function

    Public ReadOnly Property M1_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month1)
        End Get
    End Property

    Public ReadOnly Property M1_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month1)
        End Get
    End Property

    Public ReadOnly Property M2_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month2)
        End Get
    End Property

    Public ReadOnly Property M2_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month2)
        End Get
    End Property

    Public ReadOnly Property M3_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month3)
        End Get
    End Property

    Public ReadOnly Property M3_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month3)
        End Get
    End Property

    Public ReadOnly Property M4_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month4)
        End Get
    End Property

    Public ReadOnly Property M4_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month4)
        End Get
    End Property

    Public ReadOnly Property M5_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month5)
        End Get
    End Property

    Public ReadOnly Property M5_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month5)
        End Get
    End Property

    Public ReadOnly Property M6_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month6)
        End Get
    End Property

    Public ReadOnly Property M6_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month6)
        End Get
    End Property

    Public ReadOnly Property M7_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month7)
        End Get
    End Property

    Public ReadOnly Property M7_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month7)
        End Get
    End Property

    Public ReadOnly Property M8_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month8)
        End Get
    End Property

    Public ReadOnly Property M8_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month8)
        End Get
    End Property

    Public ReadOnly Property M9_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month9)
        End Get
    End Property

    Public ReadOnly Property M9_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month9)
        End Get
    End Property

    Public ReadOnly Property M10_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month10)
        End Get
    End Property

    Public ReadOnly Property M10_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month10)
        End Get
    End Property

    Public ReadOnly Property M11_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month11)
        End Get
    End Property

    Public ReadOnly Property M11_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month11)
        End Get
    End Property

    Public ReadOnly Property M12_CreditMinDebit As Decimal
        Get
            Return _CreditMinDebit(Month12)
        End Get
    End Property

    Public ReadOnly Property M12_SumCreditMinDebit As Decimal
        Get
            Return _SumCreditMinDebit(Month12)
        End Get
    End Property


End Class
End Namespace
