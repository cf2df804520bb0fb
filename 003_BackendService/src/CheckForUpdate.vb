''' <summary>
''' A scheduled task queues an update check every 12 hours. The check stores whether an update
''' exists and its build date on the server record, and ignores any failure.
''' </summary>
Public Class CheckForUpdateTask
    Inherits BackendTaskBase
    Public Overrides Sub Run()
        Try
            Dim info = SharedTaskFunctions.CheckProgramUpdate
            _bc.Server.update_available = Not info.latest
            _bc.Server.update_available_date = info.build_date
        Catch ex As Exception

        End Try
    End Sub
End Class

Public Class CheckForUpdateScheduledTask
    Inherits ScheduledTask
    ''' <summary>
    ''' Shared by all instances; MinValue puts the first NextRun far in the past.
    ''' </summary>
    Private Shared LastRun As Date = Date.MinValue
    Public Overrides Sub Run()
        _bc.AddTask(New CheckForUpdateTask, False)
        LastRun = Now
    End Sub

    Public Overrides Function NextRun() As Date
        Return LastRun.AddHours(12)
    End Function


End Class
