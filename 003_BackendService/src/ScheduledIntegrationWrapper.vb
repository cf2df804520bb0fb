Imports AppCore, AppCore.Utils
Imports Integrations

Public Class ScheduledIntegrationWrapper
    Inherits ScheduledDatabaseTask

    Public Shared Function Create(db As BackendServiceClient.ServerDatabase, child As melredor.IScheduledTask) As ScheduledIntegrationWrapper
        Return New ScheduledIntegrationWrapper(db, child)
    End Function

    Protected Overrides Sub RunDb(ddx As melredor.MelreDorContext)
        ' The time is stored under the child's type, so each integration keeps its own last run
        ' per database. It is set before Run, so a failing run still counts as run.
        SetLastRunNow(_child)
        _child.Run(ddx)
    End Sub

    Private WithEvents _child As melredor.IScheduledTask

    Private _taskname As String = Nothing

    Sub New(db As BackendServiceClient.ServerDatabase, child As melredor.IScheduledTask)
        MyBase.New(db)
        _child = child
    End Sub

    Public Overrides Function getName() As String
        If (_taskname Is Nothing) Then
            ' Until EnabledDB has read the run info, the name comes from the child's class name
            ' with "Task" and "Scheduled" removed.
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
        ' Uses the later of the in-memory time and the child's stored LastRun.
        _lastrun = DateMax(GetLastRun(_child), ri.LastRun)
        Dim d As Date = _lastrun.Add(ri.RunInterval)
        'If the time only has hours and minutes, and specifies a specific starttime, run on the starttime
        Dim nextruntime As Date
        ' A start time of exactly 00:00 reads as no start time. Example with interval 24h: last
        ' run 10:00 gives d = next day 10:00. Start 02:00 becomes next day 02:00, and diff 8h <
        ' 24h, so the next run is at 02:00.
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
        ' Falls back to the shared store until NextRunDB or SetLastRun has set the field.
        If _lastrun = Nothing Then Return GetLastRun(_child)

        Return _lastrun
    End Function

    Public Overrides Sub SetLastRun()
        _lastrun = Date.Now
        SetLastRunNow(_child)
    End Sub

End Class
