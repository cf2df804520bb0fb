' Runs supplier-wide creditor jobs. AutoReconcileAll clears stale allocations and then calls each
' supplier's own AutoAllocate, all inside one save, raising Progress once per supplier.
' AgeAnalysisAll runs the supplier lookup query and then runs the single-supplier AgeAnalysis
' query for each entry through a task list. It gathers the non-empty results in a ConcurrentBag,
' because the task callbacks may add to it concurrently. It opens a read transaction only when the
' caller has none, and closes it before any collected error is rethrown.
Imports System.Collections.Concurrent
Imports melredor.DD.Supplier
Imports AppCore
Imports melredor.Queries

Namespace Supplier
Public Class CrMasterExtended
    Public Shared Event Progress(ByVal mcount As Integer, ByVal mmax As Integer)

    Public Shared Sub AutoReconcileAll(ByVal ddx As MelreDorContext, ByVal asof As Date)

        ddx.BeginSave()
        ' Before the per-supplier pass, any row that has a debit or no credit loses its nonzero
        ' allocation. This reset and every AutoAllocate call share the save begun above.
        ddx.runSQL("UPDATE crdetail SET allocation = 0 WHERE (debit > 0 OR credit = 0) AND allocation <> 0")
        Dim cnt As Integer
        Dim suppliers = ddx.All(Of Crmaster)()
        Dim max = suppliers.Count
        cnt = 0
        For Each cc In suppliers
            cnt += 1
            ' The count is 1-based: the third of 40 suppliers raises (3, 40).
            RaiseEvent Progress(cnt, max)
            cc.AutoAllocate(ddx, asof)
        Next
        ddx.EndSave()

    End Sub

    Public Delegate Sub AgeAnalysisAllPrg(status As String)

    Public Shared Function AgeAnalysis(ByVal ddx As MelreDorContext, ByVal supplierno As Integer, ByVal asof As Date) As melredor.Queries.supplier_age_analysis

        Dim ageanalysis_qry As New melredor.Queries.supplier_age_analysis_qry(ddx, asof)
        ageanalysis_qry._advanced_mode = True
        ageanalysis_qry.AddWhere("crmaster.creditorno", supplierno)
        ageanalysis_qry.Run()
        ' Returns Nothing when the supplier yields no age-analysis row; otherwise only the first
        ' row is returned.
        If ageanalysis_qry.List.Count = 0 Then Return Nothing

        Return ageanalysis_qry.List(0)
    End Function


    Public Shared Function AgeAnalysisAll(ByVal ddx As MelreDorContext, ByVal asof As Date, Optional ByVal cb As AgeAnalysisAllPrg = Nothing) As MelreDorBindingList(Of melredor.Queries.supplier_age_analysis)

        Dim cl = New melredor.Queries.supplier_main_lookup_qry(ddx)
        cl.Run()

        Dim ageanalysislist As New ConcurrentBag(Of melredor.Queries.supplier_age_analysis)

        ' Records whether this call opened the read, so it closes only its own and leaves a
        ' caller's transaction open.
        Dim _trans_active As Boolean = False
        If Not ddx.IsTransactionActive Then
            ddx.BeginRead()
            _trans_active = True
        End If

        Dim pr As New MPCDBTaskList(Of supplier_main_lookup)(cl.List,
            Sub(lddx As MelreDorContext, cust As supplier_main_lookup)
                Dim statement = CrMasterExtended.AgeAnalysis(lddx, cust.creditorno, asof)
                If statement IsNot Nothing Then
                    ageanalysislist.Add(statement)
                End If
            End Sub)
        pr.UseSavepoints = False
        If cb IsNot Nothing Then
            ' The callback receives only the message text; the percentage is dropped.
            AddHandler pr.Progress, Sub(percP As Integer, ByVal msgP As String)
                                        cb(msgP)
                                    End Sub
        End If
        pr.Run(ddx)
        Dim errors As List(Of Exception) = pr.Exceptions
        If _trans_active Then ddx.EndRead()

        ' Throw leaves the loop, so only the first collected exception escapes, and the gathered
        ' results are not returned.
        For Each ex In errors
            Throw ex
        Next

        Return New MelreDorBindingList(Of supplier_age_analysis)(ageanalysislist.ToArray)
    End Function


End Class
End Namespace
