' Scheduled-task wrapper that runs a brisaVex sync at an interval taken from configuration.
' GetRunInfo tells the scheduler whether the task is enabled and how often it runs. Run checks the
' same autosync flag again, prepares a brisaVexSync, and forwards its progress to the Progress
' event, while exceptions are only written to the console.
Imports melredor
Namespace brisaVex
    Public Class brisaVexSyncScheduledTask
        Implements IScheduledTask

        Public Event Progress(ByVal totalperc As Integer, ByVal message As String) Implements IScheduledTask.Progress

        Function GetRunInfo(ByVal ddx As MelreDorContext) As ScheduledTaskRunInfo Implements IScheduledTask.GetRunInfo
            Dim x As New ScheduledTaskRunInfo
            x.Enabled = ddx.Config.getConfigBool("brisavex.autosync", True) 'check that brisavex is enabled
            x.StartTime = New Date(2000, 1, 1, 0, 0, 0)
            Dim interval As Integer
            ' When autosync is off, the interval is forced to one minute. Run exits on the same
            ' flag, so those runs do nothing.
            If ddx.Config.getConfigBool("brisavex.autosync", True) Then
                interval = ddx.Config.getConfigInt("brisavex.autosync.syncinterval")
            Else
                interval = 1
            End If
            ' The interval is in minutes: a syncinterval of 15 gives TimeSpan(0, 15, 0).
            x.RunInterval = New TimeSpan(0, interval, 0)
            x.TaskName = "brisaVex"
            Return x
        End Function

        Sub Run(ByVal ddx As MelreDorContext) Implements IScheduledTask.Run
            If ddx.Config.getConfigBool("brisavex.autosync", True) = False Then
                Exit Sub
            End If

            Dim sync As New brisaVexSync
            sync.setUISyncContext()
            sync.CheckConnection()
            sync.SetAutoSyncTasks(ddx)

            ' Handlers are attached after CheckConnection and SetAutoSyncTasks, so only events
            ' raised during sync.Run are forwarded.
            AddHandler sync.ProgressEvent, Sub(totalperc As Integer, totalmsg As String, taskperc As Integer, taskmsg As String)
                                               ' The total and task messages are joined with a
                                               ' space, and the task percentage is dropped.
                                               RaiseEvent Progress(totalperc, String.Format("{0} {1}", totalmsg, taskmsg))
                                           End Sub
            AddHandler sync.ExceptionHappened, Sub(ex As Exception)
                                                   Console.WriteLine("brisaVex:Exception")
                                                   Console.WriteLine(ex)

                                               End Sub
            sync.Run(ddx)
        End Sub
    End Class
End Namespace
