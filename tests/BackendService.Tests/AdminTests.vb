Imports System.IO
Imports BackendServiceClient
Imports FirebirdSql.Data.FirebirdClient
Imports ServiceStack.ServiceClient.Web
Imports Xunit

''' <summary>
''' The admin routes and tasks of BackendUI, through BackendClient (plain JSV where it has no call).
''' </summary>
<Collection("server")>
Public Class AdminTests
    Private ReadOnly _f As ServerFixture

    Public Sub New(f As ServerFixture)
        _f = f
    End Sub

    Private Function Connection(db As ServerDatabase) As FbConnection
        Dim conn As New FbConnection(_f.Server._backend.Settings.connectionStringBuilderForDatabase(db).ToString)
        conn.Open()
        Return conn
    End Function

    <Fact>
    Public Sub Databases_ListUpdateScheduleActiveQueriesAndCancel()
        Dim db = _f.Register("admin")
        Dim c = _f.Client()
        Try
            Dim list = New JsvServiceClient(ServerFixture.Url).Get(Of List(Of ServerDatabase))("/database")
            Assert.Contains(list, Function(d) d.ID = db.ID)

            db.Description = "Admin Co"
            db.BackupEnabled = False
            c.DatabaseUpdate(db)
            Assert.Equal("Admin Co", c.DatabaseClient.Retrieve(db.ID).Description)
            Assert.False(_f.Server._backend.DatabaseByID(db.ID).BackupEnabled)

            Assert.Contains(c.DatabaseSchedule(db.ID), Function(t) t.Name = "Database Sweep And Index Selectivity Update" AndAlso t.Enabled)

            ' Another connection with an open statement is listed; cancelling its transaction drops it.
            Dim conn = Connection(db)
            Dim cmd As New FbCommand("select current_connection from rdb$database", conn, conn.BeginTransaction)
            Dim me_id = CLng(cmd.ExecuteScalar)
            Dim q = c.DatabaseActiveQueries(db.ID).First(Function(r) r.CONNECTION_ID = me_id)
            c.TransactionCancel(db.ID, q.TRANSACTION_ID, q.CONNECTION_ID)
            Assert.ThrowsAny(Of Exception)(Function() cmd.ExecuteScalar)
        Finally
            c.Stop()
            _f.Server._backend.Settings.ServerInfo.databases.Remove(_f.Server._backend.DatabaseByID(db.ID))
        End Try
    End Sub

    <Fact>
    Public Sub License_ShownAndAMalformedKeyIsRefused()
        Dim c = _f.Client()
        Try
            Assert.Equal("TRIAL", c.GetLicense().license_key)
            Dim l = c.NewLicenseKey("NOT-A-KEY", Nothing)
            Assert.False(l.Valid)
            Assert.False(String.IsNullOrEmpty(l.Status))
            Assert.Equal("Trial", BackendClient.ServerInfo(ServerFixture.Url).License.Status)
        Finally
            c.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub NewCompany_CreatesTheDatabaseAndTheTrialAllowsOne()
        Dim c = _f.Client()
        Dim db As ServerDatabase = Nothing
        Try
            Dim last = ServerFixture.RunTask(c, Function() c.CreateDatabase("New Shop"))
            Assert.True(last.complete, last.status)
            db = _f.Server._backend.getRegisteredDBs.Single(Function(d) d.Description = "New Shop")
            Assert.Equal("new_shop", db.DatabaseName)
            Using conn = Connection(db), cmd As New FbCommand("select branch_name from c_branches", conn)
                Assert.Equal("Head Office", cmd.ExecuteScalar)
            End Using

            last = ServerFixture.RunTask(c, Function() c.CreateDatabase("Second Shop"))
            Assert.True(last.failure)
            Assert.Contains("No more companies allowed", last.status)
        Finally
            c.Stop()
            If db IsNot Nothing Then _f.Server._backend.Settings.ServerInfo.databases.Remove(db)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseTasks_SafeCopyExclusiveUseSweepRebuildIndexesAndUpgrade()
        Dim db = _f.Register("maint")
        Dim c = _f.Client()
        Try
            ' The copy opens as a database of its own.
            Dim req As New DatabaseSafeCopyRequest With {.Database = db}
            Assert.True(ServerFixture.RunTask(c, Function() c.DatabaseSafeCopy(req)).complete)
            Using conn As New FbConnection(_f.Server._backend.Settings.connectionStringBuilderForDatabase(New ServerDatabase With {.DatabasePath = req.getSafeCopyFileName}).ToString)
                conn.Open()
            End Using

            Dim onDb = Function(name As String) New Func(Of ServerTaskProgress, Boolean)(Function(p) p.database IsNot Nothing AndAlso p.database.ID = db.ID AndAlso p.taskname = name)
            For Each t In {ServerFixture.RunTask(c, AddressOf c.GetExclusiveDatabaseUse, onDb("DatabaseExclusiveUseTask")),
                           ServerFixture.RunTask(c, Function() c.DatabaseSweep(db.ID)),
                           ServerFixture.RunTask(c, Function() c.DatabaseRebuildIndexes(db.ID)),
                           ServerFixture.RunTask(c, AddressOf c.DatabasesUpgrade, onDb("DatabaseUpgradeTask"))}
                Assert.True(t.complete, t.taskname & ": " & t.status)
            Next
        Finally
            c.Stop()
            _f.Server._backend.Settings.ServerInfo.databases.Remove(db)
        End Try
    End Sub

    <Fact>
    Public Sub Backup_SettingsOneDatabaseCloudUploadAndRestore()
        Dim db = _f.Register("bk")
        Dim c = _f.Client()
        Dim copies = Path.Combine(_f.Folder, "copies")
        Directory.CreateDirectory(copies)
        Try
            ' The server's default backup folder, which the backup makes.
            Dim bs = c.getBackupSettings()
            bs.Locations.Add(New ServerBackupLocation With {.Path = copies})
            Assert.Equal(Path.Combine(_f.Folder, "backup"), c.setBackupSettings(bs).DefaultBackupPath)

            ' Cloud backup on (it needs a ClientID): the backup stages a copy and queues the upload.
            Dim si = BackendClient.ServerInfo(ServerFixture.Url)
            si.ClientID = "C1"
            c.UpdateServerInfo(si)
            Dim s = c.GetSettings()
            s.ValvaNixBackup = True
            c.SaveSettings(s)

            Dim req As New BackupOneRequest With {.Database = db, .BackupLocation = bs.MakeDefaultBackupLocation}
            Dim last = ServerFixture.RunTask(c, Function() c.BackupOne(req), Function(p) p.taskname = "CloudBackupUploadTask" AndAlso p.database.ID = db.ID)
            Assert.True(last.complete, last.status)
            Assert.True(File.Exists(req.getBackupFilePathCompressed))
            Assert.True(File.Exists(Path.Combine(copies, "bk_Latest.bkp.7z")))
            Assert.NotEmpty(_f.Cloud.Uploads())
            Assert.True(c.GetSettings().ValvaNixBackupBytesTransferred > 0)

            ' A restore brings back the backed-up state, with the shop syncs switched off.
            Using conn = Connection(db), cmd As New FbCommand("insert into c_config (ckey, cvalue) values ('test.after.backup', 'x')", conn)
                cmd.ExecuteNonQuery()
            End Using
            last = ServerFixture.RunTask(c, Function() c.Restore(req.getBackupFilePathCompressed, db.ID))
            Assert.True(last.complete, last.status)
            Using conn = Connection(db), cmd As New FbCommand("select count(*) from c_config where ckey = 'test.after.backup'", conn)
                Assert.Equal(0, CInt(cmd.ExecuteScalar))
                cmd.CommandText = "select cvalue from c_config where ckey = 'brisavex.autosync'"
                Assert.Equal("False", cmd.ExecuteScalar)
            End Using
        Finally
            Dim s = c.GetSettings()
            s.ValvaNixBackup = False
            c.SaveSettings(s)
            c.Stop()
            _f.Server._backend.Settings.ServerInfo.databases.Remove(db)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseList_GivesTheDatabaseNameNotTheDescription()
        Dim db As New ServerDatabase("listed", "Listed Co", Path.Combine(_f.Folder, "listed.fdb"))
        _f.Server._backend.Settings.ServerInfo.databases.Add(db)
        Try
            Dim list = New JsvServiceClient(ServerFixture.Url).Get(Of List(Of ServerDatabase))("/database")
            Assert.Equal("listed", list.Single(Function(d) d.ID = db.ID).DatabaseName)
        Finally
            _f.Server._backend.Settings.ServerInfo.databases.Remove(db)
        End Try
    End Sub

    <Fact>
    Public Sub BackupCopy_RollingMaintenanceLeavesOtherDatabasesBackups()
        Dim dir = Path.Combine(_f.Folder, "rolling")
        Directory.CreateDirectory(dir)
        Dim others = {"shopfront_01Jan26_10-00.bkp", "shopfront_02Jan26_10-00.bkp", "shopfront_03Jan26_10-00.bkp"}
        For Each o In others
            File.WriteAllText(Path.Combine(dir, o), "x")
        Next
        Dim src = Path.Combine(_f.Folder, "shop_04Jan26_10-00.bkp")
        File.WriteAllText(src, "x")
        Dim keep = _f.Server._backend.Settings.Backup.backups2keep
        _f.Server._backend.Settings.Backup.backups2keep = 1
        Try
            Dim req As New BackupOneRequest With {.Database = New ServerDatabase("shop", "shop", src), .BackupLocation = New ServerBackupLocation With {.Path = dir}}
            Call New Global.BackendService.BackupRestore(_f.Server._backend.Settings).CopyBackup(src, req)
            Assert.All(others, Sub(o) Assert.True(File.Exists(Path.Combine(dir, o)), o))
        Finally
            _f.Server._backend.Settings.Backup.backups2keep = keep
        End Try
    End Sub
End Class
