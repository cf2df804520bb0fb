''' <summary>
''' Queues one backup per registered database that has backup enabled; the backups run later as
''' separate tasks.
''' </summary>
Public Class BackupAllTask
    Inherits BackendTaskBase
    Public Sub New()

    End Sub

    Public Overrides Function getName() As String
        Return "Schedule Backup"
    End Function

    Public Overrides Sub Run()
        Dim dbs = _bc.getRegisteredDBs
        For Each db In dbs
            If Not db.BackupEnabled Then Continue For

            Dim t As New BackupScheduledTask(db)
            _bc.AddTask(t, False)
        Next
    End Sub
End Class

''' <summary>
''' Queues an exclusive-use task for every registered database, regardless of its backup setting.
''' </summary>
Public Class DatabaseAllExclusiveUseTask
    Inherits BackendTaskBase
    Public Sub New()

    End Sub

    Public Overrides Sub Run()
        Dim dbs = _bc.getRegisteredDBs
        For Each db In dbs
            _bc.AddDatabaseTask(New DatabaseExclusiveUseTask(db), True)
        Next
    End Sub
End Class

''' <summary>
''' Queues an index rebuild for every registered database, regardless of its backup setting.
''' </summary>
Public Class AllDatabaseRebuildIndexesTask
    Inherits BackendTaskBase
    Public Sub New()

    End Sub

    Public Overrides Sub Run()
        Dim dbs = _bc.getRegisteredDBs
        For Each db In dbs
            _bc.AddDatabaseTask(New DatabaseRebuildIndexesTask(db), True)
        Next
    End Sub
End Class
