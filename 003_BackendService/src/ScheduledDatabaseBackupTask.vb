' Backs up one database, either on the backup schedule or from a request. It copies the result to
' each configured location, stages a copy for cloud upload and reports failures. RunDb first makes
' an image backup and copies it to every location with WithImages, compressed or not per location.
' A second, no-image backup is made when any location lacks images, or when cloud backup is on and
' the image backup exceeds 2048 MB. NextRunDB picks the earlier of two daily backup times not yet
' passed by the last backup. FailureTask surfaces copy errors as failing tasks.
Imports BackendServiceClient
Imports AppCore
Imports melredor

Public Class BackupScheduledTask
    Inherits ScheduledDatabaseTask

    ''' <summary>
    ''' Set only by the request constructor; when set, RunDb backs up exactly as requested instead
    ''' of building a default request.
    ''' </summary>
    Private _request As BackendServiceClient.BackupOneRequest = Nothing
    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Public Sub New(brq As BackupOneRequest)
        MyBase.New(brq.Database)
        _request = brq
    End Sub

    Public Overrides Function getName() As String
        Return "Backup"
    End Function

    Protected Overrides Sub RunDb(ddx As MelreDorContext)
        Dim sdb = _bc.DatabaseByID(_db.ID)
        ' Stamped before the backup runs, so these times move forward even when the backup then
        ' fails.
        sdb.LastBackup = Now
        _bc.Settings.Backup.lastbackup = Date.Now
        _bc.Settings.Save()

        Dim brq As New BackendServiceClient.BackupOneRequest
        If _request Is Nothing Then
            brq.Database = _db
            brq.BackupLocation = _bc.Settings.Backup.MakeDefaultBackupLocation
            brq.BackupLocation.WithImages = True
        Else
            brq = _request
        End If

        Dim db = brq.Database

        Dim p As New BackupRestore(_bc.Settings)
        AddHandler p.BackupProgressEvent, Sub(msg As String, perc As Integer)
                                              ReportStatus(msg, perc)
                                          End Sub
        Dim originalFn As String
        Try
            originalFn = p.Backup(brq)
        Catch ex As Exception
            ' Keeps the original stack trace for the rethrow below.
            Utils.PreserveStackTrace(ex)

            Try
                ' Failure mail is skipped for databases whose name starts with demo,
                ' case-insensitively. The report reads the configured default from-address and the
                ' distinct branch and trading names from the database itself.
                If Not brq.Database.DatabaseName.ToLowerInvariant.StartsWith("demo") Then
                    Dim cbdd As New BasicDBData(_bc.Settings.connectionStringBuilderForDatabase(brq.Database).ToString)

                    Dim dbcustemail = cbdd.getSQLvalue(Of String)("SELECT cvalue FROM C_CONFIG WHERE ckey = 'email.from.default'")
                    Dim dbcustbranch = cbdd.getSQLvalue(Of String)("select list(DISTINCT BRANCH_NAME,';') from C_BRANCHES where BRANCH_NAME is not null")
                    Dim dbcusttrading = cbdd.getSQLvalue(Of String)("select list(DISTINCT TRADINGNAME,';') from C_BRANCHES where TRADINGNAME is not null")

                    Dim toemail As New List(Of String)
                    toemail.Add("bugs@vendor.example")

                    Dim toemails As String = String.Join(",", toemail.ToArray)

                    Dim body = <body>
                                          Error: <%= ex.Message %>
                                          Database: <%= brq.Database.DatabaseName %>
                                          DatabasePath: <%= brq.Database.DatabasePath %>
                                          LastBackup: <%= Utils.datetime2humanestring(brq.Database.LastBackup) %>

                                          ClientID: <%= Me._bc.Settings.ServerInfo.ClientID %>
                                          Cloud Backup: <%= Me._bc.Settings.ServerInfo.ValvaNixBackup %>
                                          Cloud Backup Last Upload: <%= Utils.datetime2humanestring(Me._bc.Settings.ServerInfo.ValvaNixBackupLastUploaded) %>
                                          Customer Email: <%= dbcustemail %>
                                          Customer Branch Name: <%= dbcustbranch %>
                                          Customer Trading Name: <%= dbcusttrading %>

                                          Stacktrace:
                                          <%= ex.ToString %>
                               </body>
                    Dim mb = body.Value

                    GlobalMod.SendEmail(String.Format("Backup Failed {0}", brq.Database.DatabaseName), mb, toemails)

                    ' The database's own address is mailed too, only when it is valid and the
                    ' message reports exhausted free disk space.
                    If Utils.isValidEmail(dbcustemail) AndAlso ex.Message.Contains("free disk space exhausted") Then
                        body = <body>
                                          Backup failed due to: <%= ex.Message %>
                                          Database: <%= brq.Database.DatabaseName %>
                                          Database Path: <%= brq.Database.DatabasePath %>
                               </body>
                        mb = body.Value
                        GlobalMod.SendEmail(String.Format("BelbeTra Backup Failed {0}", brq.Database.DatabaseName), mb, dbcustemail)
                    End If
                End If

                ' Replaces every existing server warning with this one; errors while reporting are
                ' swallowed so the original exception is what gets rethrown.
                _bc.Settings.ServerInfo.ServerWarnings.Clear()
                _bc.Settings.ServerInfo.ServerWarnings.Add(String.Format("Database Backup Failed {0}", brq.Database.DatabaseName))
            Catch ex2 As Exception

            End Try


            Throw
        End Try

        ' Reached only after a successful backup, because the catch always rethrows.
        Dim f As New IO.FileInfo(originalFn)
        Dim filesizeMB As Int64 = AppCore.Utils.BytesToMegabytes(f.Length)
        ' E.g. a 3000 MB backup is oversize, so the cloud copy is taken from the smaller no-image
        ' backup instead.
        Dim dbOversize As Boolean = filesizeMB > 2048

        If _bc.Settings.ServerInfo.ValvaNixBackup And Not dbOversize Then
            ReportStatus(String.Format("Copying {0} for cloud backup", db.DatabaseName), 100)
            MakeCopyForCloud(originalFn, brq)
            _bc.AddDatabaseTask(New CloudBackupUploadTask(db), True)
        End If

        ' One compressed file is produced up front and reused for every location with Compress
        ' set.
        Dim backupcompressed = p.CompressBackup(originalFn, brq.Database)
        Dim noImageBackupNeeded As Boolean = False
        For Each loc As ServerBackupLocation In _bc.Settings.Backup.Locations
            If loc.WithImages Then
                brq.BackupLocation = loc.Copy
                ' A copy error queues a FailureTask and the loop moves on to the next location.
                Try
                    If loc.Compress Then
                        p.CopyBackup(backupcompressed, brq)
                    Else
                        p.CopyBackup(originalFn, brq)
                    End If
                Catch ex As Exception
                    _bc.AddTask(New BackendService.FailureTask(String.Format("Could not copy backup {0}", ex.Message)), True)
                End Try
            Else
                ' Locations without images are served after this loop by the second backup.
                noImageBackupNeeded = True
            End If
        Next
        p.DeleteUneededBackupVersion(originalFn)

        ' E.g. cloud on and 3000 MB: the no-image pass is forced even when every location takes
        ' images, so the cloud still gets a file.
        If _bc.Settings.ServerInfo.ValvaNixBackup And dbOversize Then
            noImageBackupNeeded = True
        End If
        'now run backup for all locations without images
        If noImageBackupNeeded Then
            ReportStatus("No Image Backups", 50)
            ' A fresh request, so neither the first pass's location nor a caller's request is
            ' reused.
            brq = New BackendServiceClient.BackupOneRequest
            brq.Database = db
            brq.BackupLocation = _bc.Settings.Backup.MakeDefaultBackupLocation
            brq.BackupLocation.WithImages = False

            ' Unlike the first pass, a failure here is not caught or mailed and propagates out of
            ' RunDb.
            originalFn = p.Backup(brq)
            If _bc.Settings.ServerInfo.ValvaNixBackup And dbOversize Then
                ReportStatus(String.Format("Copying {0} for cloud backup", db.DatabaseName), 100)
                MakeCopyForCloud(originalFn, brq)
                _bc.AddDatabaseTask(New CloudBackupUploadTask(db), True)
            End If

            backupcompressed = p.CompressBackup(originalFn, brq.Database)
            For Each loc As ServerBackupLocation In _bc.Settings.Backup.Locations
                If loc.WithImages Then
                    'already did
                Else
                    brq.BackupLocation = loc.Copy
                    Try
                        If loc.Compress Then
                            p.CopyBackup(backupcompressed, brq)
                        Else
                            p.CopyBackup(originalFn, brq)
                        End If
                    Catch ex As Exception
                        _bc.AddTask(New BackendService.FailureTask(String.Format("Could not copy backup {0}", ex.Message)), True)
                    End Try
                End If
            Next
            p.DeleteUneededBackupVersion(originalFn)
        End If

    End Sub

    ''' <summary>
    ''' Stages the backup as DatabaseName.bkp in valvanix/backup-local for CloudBackupUploadTask,
    ''' creating the three folders when missing.
    ''' </summary>
    Private Sub MakeCopyForCloud(sourceFn As String, brq As BackupOneRequest)
        Dim databasesPath As String = System.IO.Path.Combine(_bc.Settings.DefaultDatabasePath, "valvanix")
        Dim workingDir As String = System.IO.Path.Combine(databasesPath, "backup-local")
        Dim archiveDir As String = System.IO.Path.Combine(databasesPath, "backup-onserver")
        If Not IO.Directory.Exists(databasesPath) Then IO.Directory.CreateDirectory(databasesPath)
        If Not IO.Directory.Exists(workingDir) Then IO.Directory.CreateDirectory(workingDir)
        If Not IO.Directory.Exists(archiveDir) Then IO.Directory.CreateDirectory(archiveDir)

        Dim fn = System.IO.Path.Combine(workingDir, brq.Database.DatabaseName & ".bkp")
        ' One pending file per database: while an earlier copy still waits for upload, the new
        ' backup is not staged.
        If IO.File.Exists(fn) Then
            'cant have 2 backups in the working dir!
            'CloudBackupUploadTask will upload & move the file in working dir to archive

            'keep existing file ...
        Else
            IO.File.Copy(sourceFn, fn, True)
        End If
    End Sub


    Public Overrides Function EnabledDB(ddx As MelreDorContext) As Boolean
        ' With no database the task reports enabled; otherwise it follows the database's backup
        ' flag.
        If _db Is Nothing Then Return True
        Return _db.BackupEnabled
    End Function

    Private Function LastBackup() As Date
        Dim ldate = GetLastRun(Me)
        ' A per-database date after the year 2000 counts as real and is compared with the recorded
        ' run; otherwise the later of the global setting and the database value is used.
        If _db.LastBackup.Year > 2000 Then Return Utils.DateMax(_db.LastBackup, ldate)
        Return Utils.DateMax(_bc.Settings.Backup.lastbackup, _db.LastBackup)
    End Function

    Public Overrides Function NextRunDB(ddx As MelreDorContext) As Date
        Dim backuptime1 As Date = _bc.Settings.Backup.backuptime1_local
        Dim backuptime2 As Date = _bc.Settings.Backup.backuptime2_local

        ' Both times are applied to today. E.g. times 02:00 and 14:00 with a last backup at 03:00
        ' today make next1 02:00 tomorrow and leave next2 at 14:00 today, which is returned.
        Dim next1 As New Date(Now.Year, Now.Month, Now.Day, backuptime1.Hour, backuptime1.Minute, backuptime1.Second, DateTimeKind.Local)

        Dim next2 As New Date(Now.Year, Now.Month, Now.Day, backuptime2.Hour, backuptime2.Minute, backuptime2.Second, DateTimeKind.Local)

        Dim pdt As Date = LastBackup()
        If pdt > next1 Then next1 = next1.AddDays(1)
        If pdt > next2 Then next2 = next2.AddDays(1)

        Return Utils.DateMin(next1, next2)
    End Function

    Public Overrides Function LastRun() As Date
        Return LastBackup()
    End Function
End Class

''' <summary>
''' A task that only fails with its message, so errors such as a failed backup copy show up through
''' the task queue; a Nothing message finishes without error.
''' </summary>
Public Class FailureTask
    Inherits BackendTaskBase
    Private _msg As String

    Public Overrides Sub Run()
        If _msg IsNot Nothing Then Throw New Exception(_msg)
    End Sub

    Public Sub New(msg As String)
        _msg = msg
    End Sub
End Class
