' Archives customer detail rows up to the month end of ArchiveDate while keeping each customer's
' aged balances. Before runs the all-customer age analysis for that month end and for today's
' month end, keeps both results, and turns the first one's ageing buckets into detail rows held in
' memory. Archive deletes the old rows, After saves the held rows under one audit number, and
' Verify reruns both analyses and requires each customer's b_total to match. Verify and After
' depend on state that Before leaves behind.
Imports melredor
Imports AppCore

Public Class CustomerArchiver
    Inherits ArchiverBase
    Implements IArchiver
    Public Sub New()
        Me.Name = "Customer"
    End Sub

    Public Property ArchiveDate As Date Implements IArchiver.ArchiveDate

    Sub Before(ddx As MelreDorContext) Implements IArchiver.Before
        Dim rtoday = New Customer.AgeAnalysisAllRunner(DateLastDayOfMonth(Me.ArchiveDate))
        rtoday.setUISyncContext()
        ' Progress text is prefixed with @archive: or @today: so the two analysis runs can be told
        ' apart.
        AddHandler rtoday.Progress, Sub(taskperc As Integer, taskmsg As String) Prg($"@archive:{taskmsg}")
        rtoday.RunAsyncAndWait(ddx)
        customerAgeBeforeArchive = rtoday.GetResult
        rtoday = New Customer.AgeAnalysisAllRunner(DateLastDayOfMonth(Date.Today))
        rtoday.setUISyncContext()
        AddHandler rtoday.Progress, Sub(taskperc As Integer, taskmsg As String) Prg($"@today:{taskmsg}")
        rtoday.RunAsyncAndWait(ddx)
        customerAgeTodayBeforeArchive = rtoday.GetResult

        Dim archiveBalance = GL.Glaccount.forName(ddx, "Archived Data Balances", , GL.Glacctype.CapitalEquity)

        ddx.BeginSave()
        ' Each row of the cutoff analysis yields up to eight detail rows; cancelling stops the
        ' loop, but EndSave still runs.
        For Each r In customerAgeBeforeArchive
            If DoCancel() Then Exit For

            Dim savearchdate = Sub(datum As Date, balance As Decimal)

                                   ' Rounds to cents and skips zero, so an empty bucket adds no
                                   ' row; 12.344 becomes a 12.34 debit and -5 becomes a 5 credit.
                                   balance = Math.Round(balance, 2)
                                   If balance = 0 Then Return
                                   Dim d As New Customer.Dbdetail
                                   d.__DoUpdateInvoicePaid = False
                                   d.__DoAutoAllocate = False
                                   d.branchno = r.branchno
                                   d.description = $"Archive Balance {datum:dd MMM yyyy}"
                                   d.reference = d.description
                                   d.editdate = Date.Now
                                   d.dbdate = datum
                                   d.module_ = "ARC"
                                   d.custno = r.custno
                                   d.empno = ddx.ActiveUserNo
                                   d.usereditno = ddx.ActiveUserNo
                                   d.clerkno = ddx.ActiveUserNo
                                   If balance > 0 Then
                                       d.debit = Math.Abs(balance)
                                   Else
                                       d.credit = Math.Abs(balance)
                                   End If
                                   ' Rows are only collected here and are saved in After, once
                                   ' Archive has deleted the old detail.
                                   Me.detailsToPost.Add(d)

                               End Sub
            ' Each older bucket is posted at the month end that many months back: if r.asof falls
            ' in month M, b_180 lands on the last day of M-6 and b_30 on the last day of M-1.
            Dim firstdayofr = DateFirstDayOfMonth(r.asof)
            savearchdate(DateLastDayOfMonth(firstdayofr.AddMonths(-6)), r.b_180)
            savearchdate(DateLastDayOfMonth(firstdayofr.AddMonths(-5)), r.b_150)
            savearchdate(DateLastDayOfMonth(firstdayofr.AddMonths(-4)), r.b_120)
            savearchdate(DateLastDayOfMonth(firstdayofr.AddMonths(-3)), r.b_90)
            savearchdate(DateLastDayOfMonth(firstdayofr.AddMonths(-2)), r.b_60)
            savearchdate(DateLastDayOfMonth(firstdayofr.AddMonths(-1)), r.b_30)
            ' The current bucket is split into its allocated part and to_allocate, both on the
            ' month end of r.asof, and they still add up to b_0. With b_0 = 100 and to_allocate =
            ' -30, this posts a 130 debit and a 30 credit.
            savearchdate(DateLastDayOfMonth(firstdayofr), r.b_0 - r.to_allocate)
            savearchdate(DateLastDayOfMonth(firstdayofr), r.to_allocate)

        Next
        ddx.EndSave()

    End Sub


    ''' <summary>
    ''' The rows collected by Before are still only in memory at this point, so this delete cannot
    ''' remove them.
    ''' </summary>
    Sub Archive(ddx As MelreDorContext) Implements IArchiver.Archive
        ' Removes every customer detail row dated on or before the month end of ArchiveDate.
        ddx.runSQL("delete from dbdetail where dbdate <= @gdate", New With {.gdate = DateLastDayOfMonth(ArchiveDate)})
    End Sub

    Sub After(ddx As MelreDorContext) Implements IArchiver.After
        ddx.BeginSave()
        ' The audit number is fetched once, and every archive row saved in this pass shares it.
        Dim archiveauditno As Integer = ddx.getAuditNo("DBDETAIL ARCHIVE")
        For Each d In detailsToPost
            d.auditno = archiveauditno
            d.__DoAutoAllocate = False
            ddx.Save(d)
        Next
        ddx.EndSave()
    End Sub
    ''' <summary>
    ''' Set by Before and read by Verify, so Verify fails if Before has not run.
    ''' </summary>
    Dim customerAgeBeforeArchive As MelreDorBindingList(Of Queries.customer_age_analysis)
    Dim customerAgeTodayBeforeArchive As MelreDorBindingList(Of Queries.customer_age_analysis)
    Sub Verify(ddx As MelreDorContext) Implements IArchiver.Verify
        Prg("Verifying Age Analysis")

        Dim rgood As Boolean = False
        ' Unlike in Before, the reruns set CustomersWithTransactionsOnly to False, so the
        ' after-archive result is not narrowed by that filter.
        Dim rtoday = New Customer.AgeAnalysisAllRunner(DateLastDayOfMonth(Me.ArchiveDate)) With {.CustomersWithTransactionsOnly = False}
        rtoday.setUISyncContext()
        AddHandler rtoday.Progress, Sub(taskperc As Integer, taskmsg As String) Prg(taskmsg)
        rtoday.RunAsyncAndWait(ddx)
        Dim customerAgeAfterArchive = rtoday.GetResult
        rtoday = New Customer.AgeAnalysisAllRunner(DateLastDayOfMonth(Date.Today)) With {.CustomersWithTransactionsOnly = False}
        rtoday.setUISyncContext()
        AddHandler rtoday.Progress, Sub(taskperc As Integer, taskmsg As String) Prg($"@today:{taskmsg}")
        rtoday.RunAsyncAndWait(ddx)
        Dim customerAgeTodayAfterArchive = rtoday.GetResult
        Prg("Comparing")
        ' A nested scan by custno: each pre-archive customer must appear in the new result with
        ' the same b_total, or an InvalidBizException names it.
        For Each custbefore In customerAgeBeforeArchive
            rgood = False
            For Each custafter In customerAgeAfterArchive
                If custbefore.custno = custafter.custno Then
                    AssertAreEqual(custafter.custno, custbefore.b_total, custafter.b_total)
                    rgood = True
                End If
            Next
            If Not rgood Then
                Throw New InvalidBizException($"Customer Age Analysis {custbefore.customer_name} Not Found")
            End If
        Next

        For Each custbeforetoday In customerAgeTodayBeforeArchive
            rgood = False
            For Each custaftertoday In customerAgeTodayAfterArchive
                If custbeforetoday.custno = custaftertoday.custno Then
                    AssertAreEqual(custbeforetoday.custno, custbeforetoday.b_total, custaftertoday.b_total)
                    rgood = True
                End If
            Next
            If Not rgood Then
                Throw New InvalidBizException($"Customer Age Analysis {custbeforetoday.customer_name} Not Found")
            End If
        Next
    End Sub
    Dim detailsToPost As New List(Of Customer.Dbdetail)
    Public Property Name As String Implements IArchiver.Name
End Class
