' Builds a trial balance that sets each account's net balance for a date range beside the same
' figure for the preceding period of about equal length. Run fills two TrialBalance objects with
' the same filters, optionally drops accounts that are zero in both periods, and converts the
' current tree into StatementEntry rows plus a closing total row. PrintToConsole and ExportToExcel
' only read Entries, so they need Run to have been called first.
Imports AppCore

Namespace GL
Public Class TrialBalanceWithPreviousPeriod
    Public Property Entries As New List(Of StatementEntry)
    Public Property DataCurrent As New List(Of sGLaccount)
    Public Property DataPrevious As New List(Of sGLaccount)

    Public property branchno as  integer? = nothing
    Public property projectno as  integer? = nothing
    public Property HideZeroAccounts As Boolean = False
    public Property forDateRange As Boolean = False
    Public Property LevelsShown As Integer = 3
    Public property DateFrom as Date 
    Public property DateTo as Date
    Public property PrevDateFrom as Date
    Public property PrevDateTo as Date

    Public Sub New(pStart As Date, pEnd As Date)
        DateFrom = pStart
        DateTo = pEnd
    End Sub

    '''cache used by TrialBalance and others
    Public Property cache As IDictionary(Of String, Object) = Nothing

    ''' <summary>
    ''' Both inner trial balances are run with HideZeroAccounts off, so accounts that are zero now
    ''' but carried a balance before are still available for the filter below.
    ''' </summary>
    Public Sub Run(ddx As MelreDorContext)
        Dim curTB = New TrialBalance(DateFrom, DateTo)
        curTB.branchno  = branchno 
        curTB.projectno = projectno 
        curTB.HideZeroAccounts = False
        curTB.forDateRange = forDateRange
        curTB.LevelsShown = LevelsShown
        curTB.cache = cache

        ' Example: for DateFrom 1 Apr, PrevDateTo is 31 Mar; if nMonths is 2, moving back gives 31
        ' Jan, and PrevDateFrom becomes 1 Jan.
        Dim nMonths = AppCore.Utils.DateDiffInMonths(DateFrom, DateTo)
        ' The previous period ends on the day before DateFrom.
        PrevDateTo = DateFrom.AddDays(-1)
        PrevDateFrom = AppCore.Utils.DateFirstDayOfMonth(PrevDateTo.AddMonths(-nMonths))
        Dim prevTB = New TrialBalance(PrevDateFrom, PrevDateTo)
        prevTB.branchno  = branchno 
        prevTB.projectno = projectno 
        prevTB.HideZeroAccounts = False
        prevTB.forDateRange = forDateRange
        prevTB.LevelsShown = LevelsShown
        prevTB.cache = cache

        curTB.Run(ddx)
        prevTB.Run(ddx)

        ' Filtering happens here rather than in TrialBalance because keeping an account depends on
        ' both periods.
        If HideZeroAccounts Then
            DataCurrent.Clear()
            'remove zero accounts
            For Each Acct In curTB.Data
                ' A top-level account stays if it has current activity, or failing that a non-zero
                ' net balance under the same AccountNo in the previous period.
                If Acct.SumDebit > 0 Or Acct.SumCredit > 0 Then
                    DataCurrent.Add(Acct)
                Else
                    'check credit/debit for prev period
                    Dim a2 = FindIn(prevTB.Data, Acct)
                    If a2 Is Nothing Then Continue For
                    If a2.SumDebitMinCredit <> 0 Then DataCurrent.Add(Acct)
                End If
            Next

            ' Only the direct children of each kept account are filtered; deeper levels are left
            ' as they are. Removal edits the Children collections of the accounts in curTB.Data.
            For Each Head In DataCurrent
                Dim remList = New List(Of sGLaccount)
                For Each Acct In Head.Children
                    If Acct.SumDebit = 0 And Acct.SumCredit = 0 Then
                        Dim a2 = FindIn(prevTB.Data, Acct)
                        If a2 Is Nothing OrElse a2.SumDebitMinCredit = 0 Then
                            remList.Add(Acct)
                        End If
                    End If
                Next
                ' Removals are gathered in remList first because removing from Head.Children while
                ' enumerating it would break the loop.
                For Each Acct In remList
                    Head.Children.Remove(Acct)
                Next
            Next

            DataPrevious = prevTB.Data

        Else
            DataCurrent = curTB.Data
            DataPrevious = prevTB.Data
        End If

        ' DataPrevious must already be set at this point, since FromsGLaccount looks up each
        ' previous-period figure there.
        For Each Item In DataCurrent
            Entries.Add(FromsGLaccount(Item))
        Next

        Dim TotalEnt = New StatementEntry()
        TotalEnt.Name = "Total"

        TotalEnt.Header_1 = "Prev.Debit"
        TotalEnt.Amount_1 = prevTB.DebitTotal
        TotalEnt.Header_2 = "Prev.Credit"
        TotalEnt.Amount_2 = prevTB.CreditTotal

        TotalEnt.Header_3 = "Debit"
        TotalEnt.Amount_3 = curTB.DebitTotal
        TotalEnt.Header_4 = "Credit"
        TotalEnt.Amount_4 = curTB.CreditTotal
        ' The total row is flagged as a section header, which makes PrintToConsole print it as a
        ' heading and ExportToExcel skip it.
        TotalEnt.IsSectionHeader = True
        Entries.Add(TotalEnt)
    End Sub

    ''' <summary>
    ''' Depth-first search by AccountNo through the whole tree. It descends into an account's
    ''' children only while no match has been found yet, and returns Nothing when no account
    ''' matches.
    ''' </summary>
    Private Function FindIn(ByVal dta As List(Of sGLaccount), target As sGLaccount) As sGLaccount
        Dim ret As sGLaccount = Nothing
        For Each t In dta
            If t.AccountNo = target.AccountNo Then ret = t
            If ret Is Nothing Then ret = FindIn(t.Children.ToList(), target)
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Converts an account and all its descendants recursively, pairing each one with its
    ''' previous-period account. If there is no previous match, an empty sGLaccount stands in for
    ''' it.
    ''' </summary>
    Private Function FromsGLaccount(current As sGLaccount) As StatementEntry
        Dim prev = FindIn(DataPrevious, current)
        if prev Is nothing then prev = new sGLaccount()
        dim ret = new StatementEntry()
        ret.AccountNo = current.AccountNo
        ret.AccTypeSection = current.AccTypeSection
        ret.Name = current.Name
        ret.FullName = current.CPath
        ret.AdditionalCode = current.AddionalAccountCode
        ret.AcctypeCode = current.AccTypeCode
        ret.Header_1 = "Prev.Debit"
        ret.Amount_1 = prev.Debit
        ret.Header_2 = "Prev.Credit"
        ret.Amount_2 = prev.Credit

        ' Each period's balance is shown on one side only. With Debit 500 and Credit 200, the
        ' debit column gets DebitMinCredit and the credit column gets 0. When Debit equals Credit,
        ' the else branch puts CreditMinDebit in the credit column.
        If prev.Debit > prev.Credit Then
            ret.Amount_1 = prev.DebitMinCredit
            ret.Amount_2 = 0
        Else
            ret.Amount_1 = 0
            ret.Amount_2 = prev.CreditMinDebit
        End If

        ret.Header_3 = "Debit"
        ret.Amount_3 = current.Debit
        ret.Header_4 = "Credit"
        ret.Amount_4 = current.Credit

        If current.Debit > current.Credit Then
            ret.Amount_3 = current.DebitMinCredit
            ret.Amount_4 = 0
        Else
            ret.Amount_3 = 0
            ret.Amount_4 = current.CreditMinDebit
        End If

        For Each child In current.Children
            ret.Children.Add(FromsGLaccount(child))
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Prints at most two levels below each top-level entry; deeper children are not printed. Each
    ''' nested level opens its own section.
    ''' </summary>
    Public Sub PrintToConsole()
        Dim writer = New AppCore.ConsoleTableBuilder("description", "Prev.Debit", "Prev.Credit", "debit", "credit")
        writer.suppressHeader = True
        writer.setColumnSettings("description", 30)
        writer.setColumnSettings("Prev.Debit", 8, AppCore.ConsoleTableBuilder.ConsoleTextColumnAlignment.Right,  "0.00")
        writer.setColumnSettings("Prev.Credit", 8, AppCore.ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        writer.setColumnSettings("debit", 8, AppCore.ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        writer.setColumnSettings("credit", 8, AppCore.ConsoleTableBuilder.ConsoleTextColumnAlignment.Right, "0.00")
        writer.BeginSection()
        For Each Item In Entries
            ' A header closes the open section before printing and opens a new one afterwards.
            if item.IsSectionHeader
                writer.EndSection()
                writer.Heading(Item.Name, Item.Amount_1, Item.Amount_2, Item.Amount_3, Item.Amount_4)
                writer.BeginSection()
            else
                writer.Write(Item.Name, Item.Amount_1, Item.Amount_2, Item.Amount_3, Item.Amount_4)
            end if
            For Each child In Item.Children
                writer.BeginSection()
                writer.Write(child.Name, child.Amount_1, child.Amount_2, child.Amount_3, child.Amount_4)
                For Each Child2 In child.Children
                    writer.BeginSection()
                    writer.Write(child2.Name, child2.Amount_1, child2.Amount_2, child2.Amount_3, child2.Amount_4)
                    writer.EndSection()
                Next
                writer.EndSection()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes only the current-period columns (Amount_3 and Amount_4) for every flattened entry.
    ''' Section-header rows, including the total row, are left out.
    ''' </summary>
    Public Sub ExportToExcel(fn As String)
        dim writer = New AppCore.XLSSheetWriter(fn)
        writer.SetActiveSheet("Trial Balance")

        writer.WriteRow("Account", "Additional Code", "Account Type", "Debit", "Credit")
        For Each Item In StatementEntry.Flatten(Entries, Nothing)
            If item.IsSectionHeader
            Else
                ' FullName is used when it is not empty; otherwise the row falls back to Name.
                writer.WriteRow(AppCore.Utils.coalesceEmpty(item.FullName, item.Name), item.AdditionalCode, item.AcctypeCode, item.Amount_3, item.Amount_4)
            end if
        Next
        writer.AutoFitAll()
        writer.SaveAndClose()
    End Sub
End Class
End Namespace
