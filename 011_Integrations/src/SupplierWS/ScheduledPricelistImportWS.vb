' Wraps a price-list import as a scheduled task, driven by a factory delegate that yields the
' import and its two config keys. GetRunInfo reports whether auto-sync is enabled, the last run
' time and the interval. Run repeats the enabled check, turns image import off, forwards
' task-level progress, stamps the last-run time and then runs the import. Both methods call the
' factory, so each call works on its own import object.
Imports System.Collections.Concurrent

Namespace SupplierWS

    Public Class ScheduledPricelistImportData
        Public import As PricelistImportWSBase
        Public configkey_autosync_enabled As String
        Public configkey_autosync_last As String
    End Class

    Public Class ScheduledPricelistImportWS
        Implements melredor.IScheduledTask


        Private GetScheduleData As Func(Of melredor.MelreDorContext, ScheduledPricelistImportData)
        Private TaskName As String

        Public Sub New(rGetScheduleData As Func(Of melredor.MelreDorContext, ScheduledPricelistImportData), name As String)
            GetScheduleData = rGetScheduleData
            TaskName = name
        End Sub

        Public Function GetRunInfo(ddx As melredor.MelreDorContext) As melredor.ScheduledTaskRunInfo Implements melredor.IScheduledTask.GetRunInfo
            Try
                Dim ri = New melredor.ScheduledTaskRunInfo
                ' If the factory throws, for example because the supplier config is incomplete,
                ' the catch below reports the task as disabled.
                Dim sd As ScheduledPricelistImportData = GetScheduleData(ddx)

                ri.Enabled = ddx.Config.getConfigBool(sd.configkey_autosync_enabled, True)
                ri.StartTime = New Date(2000, 1, 1, 0, 0, 0)
                ri.LastRun = ddx.Config.getConfigDatetime(sd.configkey_autosync_last, True)
                Dim mins As Integer
                ' 60 minutes between runs when auto-sync is on, 10 otherwise.
                If ddx.Config.getConfigBool(sd.configkey_autosync_enabled, True) Then
                    mins = 60
                Else
                    mins = 10
                End If
                ri.RunInterval = New TimeSpan(0, mins, 0)
                ri.TaskName = Me.TaskName

                Return ri
            Catch ex As Exception
                Dim ri = New melredor.ScheduledTaskRunInfo
                ri.Enabled = False
                ri.TaskName = Me.TaskName
                Return ri
            End Try

        End Function

        Public Event Progress(procent As Integer, msg As String) Implements melredor.IScheduledTask.Progress

        Public Sub Run(ddx As melredor.MelreDorContext) Implements melredor.IScheduledTask.Run
            Dim sd As ScheduledPricelistImportData = GetScheduleData(ddx)
            ' The scheduler may still call Run, so the enabled flag is checked again here.
            If Not ddx.Config.getConfigBool(sd.configkey_autosync_enabled, True) Then Exit Sub
            Dim it = sd.import
            it.ImportImages = False
            AddHandler it.CompletedEvent, Sub()
                                          End Sub
            AddHandler it.ExceptionHappened, Sub(ex As Exception)
                                             End Sub
            ' Only the per-task percentage and message are passed on; overall progress is dropped.
            AddHandler it.ProgressEvent, Sub(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String)
                                             RaiseEvent Progress(taskperc, taskmsg)
                                         End Sub
            ' Stamped before the import runs, so a run that throws still counts as the last run.
            ddx.Config.setConfig(sd.configkey_autosync_last, Date.Now)
            it.Run(ddx)
        End Sub
    End Class

End Namespace
