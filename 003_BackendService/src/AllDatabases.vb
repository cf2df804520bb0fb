''' <summary>
''' Fan-out tasks that walk every registered database and queue one per-database task for each: a
''' scheduled backup only where backups are enabled, and an exclusive-use or index-rebuild task for
''' every database.
''' </summary>
Public Class BackupAllTask
    Inherits BackendTaskBase
    Public Sub New()

    End Sub

    Public Overrides Function getName() As String
        Return "Schedule Backup"
    End Function

    Public Overrides Sub Run()
        For Each db In _bc.getRegisteredDBs
            If Not db.BackupEnabled Then Continue For

            ' Queued through AddTask with False, whereas the other two classes use AddDatabaseTask
            ' with True.
            _bc.AddTask(New BackupScheduledTask(db), False)
        Next
    End Sub
End Class

Public Class DatabaseAllExclusiveUseTask
    Inherits BackendTaskBase
    Public Sub New()

    End Sub

    Public Overrides Sub Run()
        For Each db In _bc.getRegisteredDBs
            _bc.AddDatabaseTask(New DatabaseExclusiveUseTask(db), True)
        Next
    End Sub
End Class

Public Class AllDatabaseRebuildIndexesTask
    Inherits BackendTaskBase
    Public Sub New()

    End Sub

    Public Overrides Sub Run()
        For Each db In _bc.getRegisteredDBs
            _bc.AddDatabaseTask(New DatabaseRebuildIndexesTask(db), True)
        Next
    End Sub
End Class
