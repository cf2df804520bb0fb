Imports melredor

''' <summary>
''' Carries notices a DTaskMaster raises itself: DTaskMaster.Notices gathers its tasks' notices on
''' every read, so a master's own notice only lasts inside one of its tasks.
''' </summary>
Public Class SyncNoticeTask
    Inherits MaintenanceBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Notices"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
    End Sub
End Class
