' Replaces GL detail up to ArchiveDate with monthly summary journal lines. Before snapshots an
' account summary over the whole range, then builds one adjustment journal per branch, with lines
' for each account that has activity in each month and a balancing line to the Archived Data
' Balances equity account. Archive deletes the detail rows with triggers disabled, After processes
' the journals that have lines, and Verify compares each account's debit-minus-credit against the
' snapshot. Before must run first, since it sets mindate, summaryBefore and ajs.
Imports melredor
Imports AppCore

Public Class GLArchiver
    Inherits ArchiverBase
    Implements IArchiver
    Sub New()
        Me.Name = "GL"
        ajs = New List(Of GL.Gl_Adjustmentjournal)
    End Sub

    Public Property Name As String Implements IArchiver.Name
    Public Property ArchiveDate As Date Implements IArchiver.ArchiveDate

    Sub Before(ddx As MelreDorContext) Implements IArchiver.Before
        ' This is the earliest GL date, coalesced with ArchiveDate. It starts both the month loop
        ' and the summary range that Verify reuses.
        mindate = coalesce(ddx.getSQLvalueDate("select min(gldate) from GLDETAIL"), ArchiveDate)
        Dim firstdate = DateFirstDayOfMonth(mindate)
        ' Months before the floor date are never looped over, so older rows are moved onto the
        ' floor date and are summarised in its month.
        If firstdate < New Date(1995, 1, 1) Then
            firstdate = New Date(1995, 1, 1)
            ddx.runSQL("update GLDETAIL set gldate = @datum WHERE gldate < @datum", New With {.datum = firstdate})
        End If

        Dim summary = New GLSummary(True)
        AddHandler summary.Progress, Sub(taskpe As Integer, taskmsg As String) Prg($"GL Summary {taskpe}%:{taskmsg}")
        summary.Run(ddx)
        summaryBefore = New GL.sGLaccount_Summary
        summaryBefore.Run(DateFirstDayOfMonth(mindate), DateLastDayOfMonth(Date.Today), 1000, Nothing, ddx)
        ' Sets ALLOWPOST to 1 on every GL account before any summary lines reference them.
        ddx.runSQL("update GLACCOUNT set ALLOWPOST=1")
        Dim branches = ddx.all(Of Common.C_Branches)()
        For Each br In branches
            ddx.BeginSave()
            Dim je = New GL.Gl_Adjustmentjournal
            je.Init(ddx)
            je.setBranch(br)
            je.description = $"Summary Archive {Me.ArchiveDate:yyyy-MM-dd} {br.branch_name}"
            ddx.Save(je)
            ajs.Add(je)
            Dim seqno = 0
            Dim archdate = firstdate
            ' A month is taken while its first day is before ArchiveDate. A mid-month ArchiveDate
            ' therefore includes its whole month, while an ArchiveDate on the first of a month
            ' excludes that month.
            Do While archdate < Me.ArchiveDate
                ' Cancelling ends the open save and leaves Before, which skips the rest of this
                ' branch and all later branches.
                If DoCancel() Then
                    ddx.EndSave()
                    Exit Sub
                End If
                Prg("{0} {1:yyyy-MM-dd}", br.branch_name, archdate)
                Dim gls = New GL.sGLaccount_Summary With {.branchno = br.branchno}
                gls.Run(DateFirstDayOfMonth(archdate), DateLastDayOfMonth(archdate), 1000, Nothing, ddx)
                Dim accounts = GL.sGLaccount_Summary.Flatten(gls.Accounts)
                seqno += 1
                Dim differencetoadd = 0D
                For Each a In accounts
                    If a.Debit > 0 Or a.Credit > 0 Then
                        ' Each pass subtracts what the saved line holds, so the loop ends once the
                        ' lines have carried the account's whole debit and credit.
                        Do While a.Debit > 0 Or a.Credit > 0
                            Dim line = je.addLine
                            With line
                                .seq = seqno
                                .gldate = gls.EndDate
                                .glaccno = a.AccountNo
                                .debit = a.Debit
                                .credit = a.Credit
                                .vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno
                                .reference = "archive"
                                ddx.Save(line)
                                differencetoadd += .debit - .credit
                                a.Debit = a.Debit - .debit
                                a.Credit = a.Credit - .credit
                            End With
                        Loop
                    End If

                Next
                If differencetoadd <> 0 Then
                    Dim sysacc = GL.Glaccount.forName(ddx, "Archived Data Balances", , GL.Glacctype.CapitalEquity)
                    Dim line = je.addLine
                    With line
                        .seq = seqno
                        .gldate = gls.EndDate
                        .glaccno = sysacc.accountno
                        ' The balancing line takes the opposite side. If the month's lines total
                        ' 500 debit and 350 credit, differencetoadd is 150, a 150 credit is
                        ' posted, and the net falls back to 0.
                        If differencetoadd > 0 Then
                            .credit = Math.Abs(differencetoadd)
                        Else
                            .debit = Math.Abs(differencetoadd)
                        End If

                        .description = "balancing"
                        .vattypeno = ddx.DefaultTaxSystem.NotApplicable.vatno
                        .reference = "archive"
                        ddx.Save(line)
                        differencetoadd += .debit - .credit
                    End With

                End If
                AssertAreEqual(0, 0D, differencetoadd)

                archdate = DateFirstDayOfMonth(archdate.AddMonths(1))
            Loop
            ddx.EndSave()
        Next


    End Sub

    Sub Archive(ddx As MelreDorContext) Implements IArchiver.Archive
        ' Triggers are off only for the delete. The summary journals are processed later, in
        ' After, so their postings are not removed here.
        Master.DisableTriggers(ddx)

        ddx.BeginSave()
        ddx.runSQL("delete from GLDETAIL where GLDATE <= @gdate", New With {.gdate = ArchiveDate})
        ddx.EndSave()
        Master.EnableTriggers(ddx)

    End Sub

    Sub After(ddx As MelreDorContext) Implements IArchiver.After
        Prg("Posting summary entries")
        For Each je In ajs
            ' Journals were saved in Before even when they had no lines; those that still have
            ' none are deleted instead of processed.
            If je.Detail.Count > 0 Then
                je.Process(ddx)
            Else
                ddx.Delete(je)
            End If
        Next
    End Sub

    Sub Verify(ddx As MelreDorContext) Implements IArchiver.Verify
        Prg("Verifying GL")
        Dim summaryAfter = New GL.sGLaccount_Summary
        summaryAfter.Run(DateFirstDayOfMonth(mindate), DateLastDayOfMonth(Date.Today), 1000, Nothing, ddx)
        Dim rfound As Boolean
        Prg("Comparing")
        For Each a In GL.sGLaccount_Summary.Flatten(Me.summaryBefore.Accounts)
            rfound = False
            ' Each pre-archive account must be found by AccountNo with an equal DebitMinCredit, or
            ' an InvalidBizException names it.
            For Each b In GL.sGLaccount_Summary.Flatten(summaryAfter.Accounts)
                If a.AccountNo = b.AccountNo Then
                    AssertAreEqual(a.AccountNo, a.DebitMinCredit, b.DebitMinCredit)
                    rfound = True
                End If
            Next
            If Not rfound Then
                Throw New InvalidBizException($"GL Account {a.Name} Not Found")
            End If
        Next

    End Sub
    Dim mindate As Date
    Private summaryBefore As GL.sGLaccount_Summary
    Private ajs As List(Of GL.Gl_Adjustmentjournal)
End Class
