' Uploads per-database backup files for cloud backup and clears the staging folder. Both classes
' work under DefaultDatabasePath/valvanix. In that folder, backup-local holds one pending .bkp per
' database and backup-onserver holds the copy last uploaded. CloudBackupUploadTask hands the
' pending file and any earlier archive to the backup client, and adds the bytes sent to the server
' settings. On completion it moves the pending file over the archive.
' CloudBackupCleanWorkingDirTask deletes every file in backup-local.
Imports ValvaNix
Imports BackendServiceClient
Imports melredor

Public Class CloudBackupCleanWorkingDirTask
    Inherits BackendTaskBase
    Public Overrides Sub Run()
        Dim basePath = My.Computer.FileSystem.CombinePath(_bc.Settings.DefaultDatabasePath, "valvanix")
        Dim workingDir = My.Computer.FileSystem.CombinePath(basePath, "backup-local")
        EmptyWorkingFolder(workingDir)
    End Sub

    ''' <summary>
    ''' Discards pending uploads; errors, including a missing folder, are ignored.
    ''' </summary>
    Private Sub EmptyWorkingFolder(folder As String)
        Try
            Dim files = System.IO.Directory.GetFiles(folder)
            For Each fn In files
                Dim fi As New System.IO.FileInfo(fn)
                fi.Delete()
            Next
        Catch ex As Exception
            'ignore errors
        End Try
    End Sub
End Class

Public Class CloudBackupUploadTask
    Inherits ScheduledDatabaseTask
    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Protected Overrides Sub RunDb(ddx As MelreDorContext)
        ' Recorded before any work, so an early return or a failure still counts as a run and the
        ' next attempt waits an hour.
        SetLastRunNow(Me)

        Dim basePath = My.Computer.FileSystem.CombinePath(_bc.Settings.DefaultDatabasePath, "valvanix")
        Dim workingDir = My.Computer.FileSystem.CombinePath(basePath, "backup-local")
        Dim archiveDir = My.Computer.FileSystem.CombinePath(basePath, "backup-onserver")

        Dim client As New ValvaNixBackupClient
        client.cts = Me.cts
        client.ClientID = _bc.Settings.ServerInfo.ClientID
        client.ServerUID = _bc.Settings.ServerInfo.serverUID
        ' An install setting CloudBackupServerUrl overrides the client's default URL when it is
        ' not Nothing.
        client.ServerURL = If(AppCore.InstallSettings.GetValue("CloudBackupServerUrl"), client.ServerURL)

        Dim workbkp = My.Computer.FileSystem.CombinePath(workingDir, _db.DatabaseName & ".bkp")
        Dim archivebkp = My.Computer.FileSystem.CombinePath(archiveDir, _db.DatabaseName & ".bkp")

        ' Stays Nothing when no archive exists yet, e.g. on a database's first upload.
        Dim archivefn As String = Nothing
        If My.Computer.FileSystem.FileExists(archivebkp) Then
            archivefn = archivebkp
        End If


        If Not My.Computer.FileSystem.FileExists(workbkp) Then
            Return 'local workingdir backup does not exist
        End If

        AddHandler client.StatusUpdated, Sub(s As ValvaNixBackupClient.Status)
                                             ReportStatus(String.Format("{0}: {1}", _db.DatabaseName, client.CurrentStatus.Status), client.CurrentStatus.ProgressPercentage)
                                         End Sub
        client.Run(workbkp, archivefn)

        ' Added whatever the final state, so partial or failed transfers are counted too.
        _bc.Settings.ServerInfo.ValvaNixBackupBytesTransferred += client.CurrentStatus.BytesTransferred
        _bc.Settings.Save()

        If client.CurrentStatus.State = ValvaNixBackupClient.States.Complete Then
            ReportStatus(String.Format("{0}: Maintenance", _db.DatabaseName), 100)
            ' The archive becomes the previous file for the next upload, and the working slot that
            ' BackupScheduledTask.MakeCopyForCloud checks is freed.
            My.Computer.FileSystem.MoveFile(workbkp, archivebkp, True)

            ReportStatus(String.Format("{0}: Upload Complete", _db.DatabaseName), 100)
            SetLastRunNow(Me)

            _bc.Settings.ServerInfo.ValvaNixBackupLastUploaded = Now
            _bc.Settings.Save()
        ElseIf client.CurrentStatus.State = ValvaNixBackupClient.States.Failed Then
            ' Any other end state returns with the pending file left in place for a later run.
            Throw New Exception(client.CurrentStatus.Status)
        End If
    End Sub

    Public Overrides Function EnabledDB(ddx As MelreDorContext) As Boolean
        Return True
    End Function

    Public Overrides Function NextRunDB(ddx As MelreDorContext) As Date
        Return GetLastRun(Me).AddHours(1)
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function


End Class
