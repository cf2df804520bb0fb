Imports AppCore, AppCore.Utils
Imports Integrations

Public Class ScheduledPricelistImportWrapper
    Inherits ScheduledDatabaseTask

    Public Shared Function Create(db As BackendServiceClient.ServerDatabase, child As Integrations.SupplierWS.ScheduledPricelistImportWS) As ScheduledPricelistImportWrapper
        Return New ScheduledPricelistImportWrapper(db, child)
    End Function

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        ' No shared last-run time is recorded here. LastRun depends only on the field set by
        ' NextRunDB or SetLastRun.
        _child.Run(ddx)
    End Sub

    Private WithEvents _child As Integrations.SupplierWS.ScheduledPricelistImportWS

    Private _taskname As String = Nothing

    Sub New(db As BackendServiceClient.ServerDatabase, child As Integrations.SupplierWS.ScheduledPricelistImportWS)
        MyBase.New(db)
        _child = child
    End Sub

    Public Overrides Function getName() As String
        If (_taskname Is Nothing) Then
            Return _child.GetType.Name.Replace("Task", "").Replace("Scheduled", "")
        Else
            Return _taskname
        End If
    End Function


    Private Sub _child_Progress(taskperc As Integer, taskmsg As String) Handles _child.Progress
        ReportStatus(taskmsg, taskperc)
    End Sub

    Public Overrides Function EnabledDB(ddx As melredor.MelreDorContext) As Boolean
        Dim ri = _child.GetRunInfo(ddx)
        _taskname = ri.TaskName
        Return ri.Enabled
    End Function

    Dim _lastrun As Date = Nothing
    Public Overrides Function NextRunDB(ddx As melredor.MelreDorContext) As Date
        Dim ri = _child.GetRunInfo(ddx)
        ' Only the child's stored LastRun is used, so a time set by SetLastRun is replaced on the
        ' next call.
        _lastrun = ri.LastRun
        Dim d As Date = _lastrun.Add(ri.RunInterval)
        'If the time only has hours and minutes, and specifies a specific starttime, run on the starttime
        Dim nextruntime As Date
        ' Example with interval 1h: last run 10:00 gives d = 11:00. Start 03:00 becomes the same
        ' day 03:00, and diff 8h >= 1h, so the run stays at 11:00.
        If ri.StartTime.Hour <> 0 Or ri.StartTime.Minute <> 0 Then
            ri.StartTime = New Date(d.Year, d.Month, d.Day, ri.StartTime.Hour, ri.StartTime.Minute, ri.StartTime.Second)
            Dim diff = (d - ri.StartTime)
            If diff < ri.RunInterval Then
                'if the difference is less than the full runinterval, then we're ok to schuedule before the scheduled starttime
                nextruntime = ri.StartTime
            Else
                'if the difference is a full runinterval or more, then we don't try to be clever. We stick to the interval, and not the starttime
                nextruntime = d
            End If
        Else
            nextruntime = d
        End If
        Return nextruntime
    End Function

    Public Overrides Function LastRun() As Date
        Return _lastrun
    End Function

    Public Overrides Sub SetLastRun()
        _lastrun = Date.Now
    End Sub

End Class
