''' <summary>
''' The supplier counterpart of CustomerArchiver: Before snapshots the supplier age analysis and
''' builds balance rows, Archive deletes the old supplier detail rows, After saves the balance rows
''' and Verify checks each supplier's total against the snapshots.
''' </summary>
Public Class SupplierArchiver
    Inherits ArchiverBase
    Implements IArchiver

    Public Property Name As String = "Supplier" Implements IArchiver.Name
    Public Property ArchiveDate As Date Implements IArchiver.ArchiveDate

    Dim ageBefore, ageTodayBefore As melredor.MelreDorBindingList(Of melredor.Queries.supplier_age_analysis)
    Dim detailsToPost As New List(Of melredor.Supplier.Crdetail)

    Private Function AgeAnalysis(ddx As melredor.MelreDorContext, asof As Date) As melredor.MelreDorBindingList(Of melredor.Queries.supplier_age_analysis)
        Return melredor.Supplier.CrMasterExtended.AgeAnalysisAll(ddx, AppCore.Utils.DateLastDayOfMonth(asof), Sub(m) Prg("{0:yyyy-MM-dd} {1}", asof, m))
    End Function

    Sub Before(ddx As melredor.MelreDorContext) Implements IArchiver.Before
        ageBefore = AgeAnalysis(ddx, ArchiveDate)
        ageTodayBefore = AgeAnalysis(ddx, Date.Today)
        For Each r In ageBefore
            If DoCancel() Then Return
            Dim firstdayofr = AppCore.Utils.DateFirstDayOfMonth(r.asof)
            ' One row per bucket, dated at the end of the month it covers, as for customers. What is
            ' owed to the supplier is a credit, and a negative balance a debit.
            Dim savearchdate = Sub(months As Integer, balance As Decimal)
                                   balance = Math.Round(balance, 2)
                                   If balance = 0 Then Return
                                   Dim d As New melredor.Supplier.Crdetail
                                   d.creditorno = r.supplierno
                                   d.branchno = ddx.DefaultBranchNo
                                   d.purdate = AppCore.Utils.DateLastDayOfMonth(firstdayofr.AddMonths(months))
                                   d.description = $"Archive Balance {d.purdate:dd MMM yyyy}"
                                   d.reference = d.description
                                   d.editdate = Date.Now
                                   d.module_ = "ARC"
                                   d.empno = ddx.ActiveUserNo
                                   d.usereditno = ddx.ActiveUserNo
                                   d.clerkno = ddx.ActiveUserNo
                                   If balance > 0 Then
                                       d.credit = balance
                                   Else
                                       d.debit = -balance
                                   End If
                                   detailsToPost.Add(d)
                               End Sub
            savearchdate(-6, r.b_180)
            savearchdate(-5, r.b_150)
            savearchdate(-4, r.b_120)
            savearchdate(-3, r.b_90)
            savearchdate(-2, r.b_60)
            savearchdate(-1, r.b_30)
            ' b_0 has the unallocated payments (to_allocate) taken off: the month's credits and
            ' those payments become two rows that still sum to b_0.
            savearchdate(0, r.b_0 + r.to_allocate)
            savearchdate(0, -r.to_allocate)
        Next
    End Sub

    Sub Archive(ddx As melredor.MelreDorContext) Implements IArchiver.Archive
        ddx.runSQL("delete from crdetail where purdate <= @gdate", New With {.gdate = AppCore.Utils.DateLastDayOfMonth(ArchiveDate)})
    End Sub

    Sub After(ddx As melredor.MelreDorContext) Implements IArchiver.After
        ddx.BeginSave()
        Dim archiveauditno As Integer = ddx.getAuditNo("CRDETAIL ARCHIVE")
        For Each d In detailsToPost
            d.auditno = archiveauditno
            ddx.Save(d)
        Next
        ddx.EndSave()
    End Sub

    Sub Verify(ddx As melredor.MelreDorContext) Implements IArchiver.Verify
        Prg("Verifying Supplier Age Analysis")
        Compare(ageBefore, AgeAnalysis(ddx, ArchiveDate))
        Compare(ageTodayBefore, AgeAnalysis(ddx, Date.Today))
    End Sub

    ''' <summary>
    ''' Every supplier in the snapshot must appear afterwards with an equal b_total.
    ''' </summary>
    Private Sub Compare(before As IEnumerable(Of melredor.Queries.supplier_age_analysis), after As IEnumerable(Of melredor.Queries.supplier_age_analysis))
        For Each b In before
            Dim a = after.FirstOrDefault(Function(x) x.supplierno = b.supplierno)
            If a Is Nothing Then Throw New melredor.InvalidBizException($"Supplier Age Analysis {b.name_trading} Not Found")
            AssertAreEqual(b.supplierno, b.b_total, a.b_total)
        Next
    End Sub
End Class
