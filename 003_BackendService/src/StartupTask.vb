' Prepares the database registry at service start and queues follow-up work. It first removes
' registry entries whose files are missing. Then, only if nothing is left registered, it registers
' an existing demo database, so a stale entry cannot block the demo. Finally it queues the cloud
' backup cleanup and telemetry tasks.
Imports AppCore
Imports System.IO

Public Class StartupTask
    Inherits BackendTaskBase

    Public Sub New()
    End Sub

    Public Overrides Sub Run()
        ReportStatus("DetachRegisteredDBsThatDoesNotExist", 1)
        DetachRegisteredDBsThatDoesNotExist()
        ReportStatus("AttachDemoIfExistsAndNoOtherDatabases", 2)
        AttachDemoIfExistsAndNoOtherDatabases()
        _bc.AddTask(New CloudBackupCleanWorkingDirTask(), False)
        _bc.AddTask(New TelemetryTask, False)
    End Sub

    ''' <summary>
    ''' Look for any registered databases in the settings file that do not exist and unregister them
    ''' </summary>
    ''' <remarks></remarks>
    Sub DetachRegisteredDBsThatDoesNotExist()
        Dim db As BackendServiceClient.ServerDatabase

        ' Iterates over a copy because entries are removed from the settings list inside the loop,
        ' and settings are saved after each removal.
        Dim cpy As New List(Of BackendServiceClient.ServerDatabase)(_bc.getRegisteredDBs)

        For Each db In cpy
            If Not File.Exists(db.DatabasePath) Then
                _bc.Settings.ServerInfo.databases.Remove(db)
                _bc.Settings.Save()
            End If
        Next
    End Sub

    Private Sub AttachDemoIfExistsAndNoOtherDatabases()
        ' Any database still registered after the check above skips the demo.
        If _bc.getRegisteredDBs.Count > 0 Then Exit Sub

        Dim demopath As String = My.Computer.FileSystem.CombinePath(_bc.Settings.DefaultDatabasePath, "demo.fdb")
        If My.Computer.FileSystem.FileExists(demopath) Then
            Dim demodb As New BackendServiceClient.ServerDatabase("demo", "Demo", demopath)
            _bc.Settings.ServerInfo.databases.Add(demodb)
            _bc.Settings.Save()
        End If
    End Sub
End Class
