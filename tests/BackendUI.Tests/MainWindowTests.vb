Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports BackendService
Imports BackendServiceClient
Imports BackendUI
Imports FirebirdSql.Data.FirebirdClient
Imports Xunit

''' <summary>
''' The main window against the real backend server (ServerFixture): shown as the program shows it, it
''' connects to localhost:55503 and fills itself; its buttons and menu items reach the server's routes.
''' </summary>
<Collection("server")>
Public Class MainWindowTests
    Implements IDisposable
    Private ReadOnly _f As ServerFixture
    Private ReadOnly _ends As New List(Of ServerTaskProgress)
    Private ReadOnly _onStatus As BackendCore.TaskStatusEventHandler = Sub(ts)
                                                                          If ts.complete OrElse ts.failure Then SyncLock _ends : _ends.Add(ts) : End SyncLock
                                                                      End Sub

    Public Sub New(f As ServerFixture)
        _f = f
        AddHandler _f.Server._backend.TaskStatus, _onStatus
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler _f.Server._backend.TaskStatus, _onStatus
    End Sub

    <Fact>
    Public Sub Window_FillsItsDatabasesLicenceAndSettingsFromTheServer()
        Dim db = _f.Register("shown")
        Try
            WithWindow(Sub(f)
                           Assert.Equal({"shown"}, Rows(f).Select(Function(d) d.DatabaseName).ToArray())
                           Assert.Equal("Trial", Find(Of Label)(f, "StatusLabel1").Text)
                           Assert.Equal(_f.Folder, Find(Of LinkLabel)(f, "lblDefaultDatabasePath").Text)
                           Assert.Equal(_f.Server._backend.Settings.Backup.backups2keep.ToString, Find(Of TextBox)(f, "Backups2keepTextBox").Text)
                           Assert.False(String.IsNullOrEmpty(Find(Of Label)(f, "lblFirebirdServerVersion").Text))
                           ' The heartbeat follows the server's idle reports.
                           Dim tip = DirectCast(Member(f, "ToolTip1"), ToolTip)
                           WaitFor(Function() tip.GetToolTip(Find(Of PictureBox)(f, "pictureHeartbeat")).StartsWith("Idle"))
                       End Sub)
        Finally
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseMenu_SweepRunsOnTheServerAndItsRowShowsTheEnd()
        Dim db = _f.Register("swept")
        Try
            WithWindow(Sub(f)
                           SelectFirstRow(f)
                           Click(f, "DatabaseMaintenanceSweepToolStripMenuItem")
                           Assert.True(Ended("Database Sweep And Index Selectivity Update").complete)
                           WaitFor(Function() Rows(f).Single().Status = "Database Sweep And Index Selectivity Update: Done")
                       End Sub)
        Finally
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub Attach_ADatabaseMadeByDataSchemaJoinsTheGrid()
        Dim made = _f.NewDatabase("Attached")
        Try
            WithWindow(Sub(f)
                           ' The user picks the file in the attach button's file dialog.
                           Click(f, "btnAttachDatabase", PickFile(made.DatabasePath))
                           Dim row = Rows(f).Single()
                           Assert.Equal("attached", row.DatabaseName)
                           Assert.Equal(made.DatabasePath, row.DatabasePath)
                           Assert.Equal(row.ID, _f.Server._backend.getRegisteredDBs.Single().ID)
                       End Sub)
        Finally
            _f.Server._backend.Settings.ServerInfo.databases.RemoveAll(Function(d) d.DatabasePath = made.DatabasePath)
        End Try
    End Sub

    <Fact>
    Public Sub BackupSettings_SavedReachTheServer()
        WithWindow(Sub(f)
                       Dim tabs = Find(Of TabControl)(f, "TabControl1")
                       tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(p) p.Text = "Settings")
                       Dim keep = Find(Of TextBox)(f, "Backups2keepTextBox")
                       keep.Text = "9"
                       Dim time1 = Find(Of DateTimePicker)(f, "Backuptime1DateTimePicker")
                       time1.Value = Date.Today.AddHours(2.5)
                       ' As leaving the boxes does.
                       keep.DataBindings("Text").WriteValue()
                       time1.DataBindings("Value").WriteValue()
                       Find(Of Button)(f, "btnSave").PerformClick()
                       Dim saved = BackendSettings.Load().Backup
                       Assert.Equal(9, saved.backups2keep)
                       Assert.Equal(New TimeSpan(2, 30, 0), saved.backuptime1_local.TimeOfDay)
                       Assert.Equal(New TimeSpan(2, 30, 0), time1.Value.TimeOfDay)
                   End Sub)
    End Sub

    <Fact>
    Public Sub DatabaseMenu_DetachTakesItOffTheServer()
        Dim db = _f.Register("detached")
        Try
            WithWindow(Sub(f)
                           SelectFirstRow(f)
                           Click(f, "DetachDatabaseToolStripMenuItem", AddressOf Yes)
                           Assert.Empty(Rows(f))
                           Assert.Null(_f.Server._backend.DatabaseByID(db.ID))
                       End Sub)
        Finally
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseMenu_PropertiesShowTheScheduleAndSaveTheDescription()
        Dim db = _f.Register("props")
        Try
            WithWindow(Sub(f)
                           SelectFirstRow(f)
                           Click(f, "PropertiesToolStripMenuItem",
                                 Sub(dlg)
                                     Dim box = Find(Of TextBox)(dlg, "TextBox1")
                                     box.Text = "Props Co"
                                     box.DataBindings("Text").WriteValue()
                                     DirectCast(Member(dlg, "bSave"), ToolStripItem).PerformClick()
                                     Assert.NotEqual(0, Find(Of DataGridView)(dlg, "ScheduledTaskInfoDataGridView").RowCount)
                                     dlg.Close()
                                 End Sub)
                           Assert.Equal("Props Co", _f.Server._backend.DatabaseByID(db.ID).Description)
                           Assert.Equal("Props Co", Rows(f).Single().Description)
                       End Sub)
        Finally
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub BackupNowAndRestore_MakeTheFilesAndBringBackTheBackedUpState()
        Dim db = _f.Register("kept")
        ' The server's default backup folder, which the backup makes.
        Dim folder = _f.Server._backend.Settings.Backup.DefaultBackupPath
        ' A customer with a document image attached, as the program's image links attach it.
        Sql(db, "insert into dbmaster (custno, name) values (1, 'Imaged')")
        Sql(db, "insert into c_document_image (docimgno, name, is_image) values (1, 'scan', 1)")
        Sql(db, "insert into db_image (dbimageno, custno, docimgno) values (1, 1, 1)")
        Try
            WithWindow(Sub(f)
                           SelectFirstRow(f)
                           For Each item In {"BackupThisDatabaseWithDocumentsImagesToolStripMenuItem", "BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem", "btnBackupAll"}
                               Click(f, item)
                               Dim r = Ended("Backup")
                               Assert.True(r.complete, item & ": " & r.status)
                           Next
                           ' The images are taken out of a copy: the live company keeps its image and link.
                           Assert.Equal(1, CInt(Sql(db, "select count(*) from db_image")))
                           Dim full = Directory.GetFiles(folder, "kept_*.bkp.7z").First(Function(p) Not p.Contains("_NI_"))
                           Dim noImages = Directory.GetFiles(folder, "kept_NI_*.bkp.7z").First(Function(p) Not p.Contains("_Latest"))

                           Sql(db, "insert into c_config (ckey, cvalue) values ('test.after.backup', 'x')")
                           ' The restore button finds the database by the backup's name.
                           Click(f, "btnRestoreBackup", PickFile(full), AddressOf Yes)
                           Dim restored = Ended("DatabaseRestoreTask")
                           Assert.True(restored.complete, restored.status)
                           Assert.Equal(0, CInt(Sql(db, "select count(*) from c_config where ckey = 'test.after.backup'")))
                           Assert.Equal(1, CInt(Sql(db, "select count(*) from db_image")))

                           ' The backup without images restores the records without the images and their links.
                           Click(f, "RestoreBackupToThisDatabaseToolStripMenuItem", PickFile(noImages), AddressOf Yes)
                           restored = Ended("DatabaseRestoreTask")
                           Assert.True(restored.complete, restored.status)
                           Assert.Equal("Imaged", Sql(db, "select name from dbmaster where custno = 1"))
                           Assert.Equal(0, CInt(Sql(db, "select count(*) from c_document_image")))
                           Assert.Equal(0, CInt(Sql(db, "select count(*) from db_image")))
                       End Sub)
        Finally
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseMenu_TasksRunOnTheirDatabase()
        Dim db = _f.Register("menu")
        ' A company's head office, as a new company gets it (the stock check works per branch).
        Sql(db, "insert into c_branches (branchno, branch_name, warehouseno) values (1, 'Head Office', 1)")
        Sql(db, "insert into c_config (ckey, cvalue) values ('branch.default', '1')")
        Try
            WithWindow(Sub(f)
                           SelectFirstRow(f)
                           For Each item In {"MakeSafeCopy:Safe Database Copy", "CheckStockLevels:Check Stock Level", "CloudBackupUpload:CloudBackupUploadTask",
                                             "RecalcIndexes:DatabaseRebuildIndexesTask", "BrisaVex:brisaVexSync", "Prestashop:Prestashop"}
                               Click(f, item.Split(":"c)(0) & "ToolStripMenuItem")
                               Dim r = Ended(item.Split(":"c)(1))
                               Assert.True(r.complete AndAlso r.database.ID = db.ID, r.taskname & ": " & r.status)
                           Next
                           Assert.Single(Directory.GetFiles(_f.Folder, "menu at *.FDB"))
                       End Sub)
        Finally
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub ToolsTab_ButtonsRunTheirTasksOnTheServer()
        Dim db = _f.Register("tools")
        Try
            WithWindow(Sub(f)
                           For Each b In {"btnDemoTask DemoTask", "bDemoFailure DemoFailureTask", "bDemoDBTaskFailure DemoDBFailureTask", "bScheduler MasterScheduleTask",
                                          "bPrestashop Prestashop", "bRebuildIndexes DatabaseRebuildIndexesTask", "bGetExclusiveDatabaseUse DatabaseExclusiveUseTask", "btnDBUpgrade DatabaseUpgradeTask"}
                               Click(f, b.Split(" "c)(0))
                               Dim r = Ended(b.Split(" "c)(1))
                               ' The demo failures fail on purpose; the window shows them in error windows.
                               Assert.True(r.complete <> r.taskname.Contains("Failure"), r.taskname & ": " & r.status)
                           Next
                           Dim errors = Application.OpenForms.OfType(Of ErrorWindow).ToList()
                           Assert.NotEmpty(errors)
                           errors.ForEach(Sub(w) w.Close())
                       End Sub)
        Finally
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub NewCompany_IsMadeAndRegisteredByTheServer()
        Dim db As ServerDatabase = Nothing
        Try
            WithWindow(Sub(f)
                           Find(Of TextBox)(f, "fNewCompanyName").Text = "UI Shop"
                           Click(f, "btnNewCompany")
                           Dim r = Ended("NewDatabaseTask")
                           Assert.True(r.complete, r.status)
                           db = _f.Server._backend.getRegisteredDBs.Single(Function(d) d.Description = "UI Shop")
                           Assert.Equal("Head Office", Sql(db, "select branch_name from c_branches"))
                           WaitFor(Function() Rows(f).Any(Function(d) d.ID = db.ID))
                       End Sub)
        Finally
            If db IsNot Nothing Then Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub Monitor_ShowsTheServersBacklogAndUsersUntilStopped()
        Dim db = _f.Register("watched")
        Try
            WithWindow(Sub(f)
                           Click(f, "btnMonitor")
                           WaitFor(Function() Rows(f).Single().ActiveUsers.HasValue AndAlso Rows(f).Single().TransactionBacklog.HasValue)
                           Assert.True(DirectCast(Member(f, "ActiveUsers"), DataGridViewColumn).Visible)
                           Click(f, "btnMonitor")
                           WaitFor(Function() Not Rows(f).Single().ActiveUsers.HasValue)
                           Assert.False(DirectCast(Member(f, "TransactionBacklog"), DataGridViewColumn).Visible)
                       End Sub)
        Finally
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub DownloadUpdate_FetchesTheFilesIntoTheServersFileFolder()
        ' The update server offers only a frontend, so the window finds no backend installer to start.
        File.WriteAllText(Path.Combine(_f.Folder, "outside", "update", "siFrontend_Update.exe"), "new frontend")
        Dim got = Path.Combine(BackendSettings.ServerFilePath, "siFrontend_Update.exe")
        Try
            WithWindow(Sub(f)
                           Dim told As String = Nothing
                           ' Nothing newer than this build: the user forces it.
                           Click(f, "btnDownloadUpdate", Function() told IsNot Nothing, AddressOf Yes, Sub(m)
                                                                                                        told = Text(m)
                                                                                                        m.Close()
                                                                                                    End Sub)
                           Assert.Contains("Update file does not exist", told)
                           Assert.Equal("new frontend", File.ReadAllText(got))
                       End Sub)
        Finally
            File.Delete(got)
        End Try
    End Sub

    <Fact>
    Public Sub RenewLicence_TheLicenceServerRefusesAndTheTrialStays()
        Dim told As String = Nothing
        WithWindow(Sub(f)
                       Click(f, "btnRenew", Function() told IsNot Nothing,
                             Sub(dlg) dlg.BeginInvoke(Sub() Find(Of Button)(dlg, "btnRequestFromWeb").PerformClick()),
                             Sub(m)
                                 told = Text(m)
                                 m.Close()
                                 Application.OpenForms.OfType(Of LicenseRenewForm).Single().Close()
                             End Sub)
                       Assert.Contains("403", told)
                       Assert.Equal("Trial", _f.Server._backend.Settings.ServerInfo.License.Status)
                       Assert.Equal("Trial", Find(Of Label)(f, "StatusLabel1").Text)
                   End Sub)
    End Sub

    <Fact>
    Public Sub CloudBackup_TurnsOnAndOffAndItsCounterResets()
        Dim si = _f.Server._backend.Settings.ServerInfo
        Dim id = si.ClientID
        si.ClientID = "C1"
        si.ValvaNixBackupBytesTransferred = 1234
        Try
            WithWindow(Sub(f)
                           ' The terms, accepted.
                           Click(f, "bCloudbackupToggle", AddressOf Yes)
                           Assert.True(BackendSettings.Load().ServerInfo.ValvaNixBackup)
                           Click(f, "bResetTransferCounter")
                           Assert.Equal(0D, si.ValvaNixBackupBytesTransferred)
                           Assert.True(si.ValvaNixBackup)
                           Click(f, "bCloudbackupToggle", AddressOf Yes)
                           Assert.False(BackendSettings.Load().ServerInfo.ValvaNixBackup)
                       End Sub)
        Finally
            si.ClientID = id
            si.ValvaNixBackup = False
        End Try
    End Sub

    <Fact>
    Public Sub BackupLocation_TypedInIsSavedOnTheServer()
        Try
            WithWindow(Sub(f)
                           Click(f, "btnAddBackupLocationCustom", Sub(dlg)
                                                                      Descendants(dlg).OfType(Of TextBox).Single().Text = "/tmp/ui-backups"
                                                                      DirectCast(Descendants(dlg).First(Function(c) c.Text = "OK"), Button).PerformClick()
                                                                  End Sub)
                           Assert.Equal("/tmp/ui-backups", BackendSettings.Load().Backup.Locations.Single().Path)
                       End Sub)
        Finally
            _f.Server._backend.Settings.Backup.Locations.Clear()
            _f.Server._backend.Settings.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the window, waits until it has connected and hides its glass pane, runs act, closes it.
    ''' </summary>
    Private Sub WithWindow(act As Action(Of MainForm))
        Dim f As New MainForm()
        Try
            f.Show()
            WaitFor(Function() Not f.Controls.OfType(Of ProgressPane).Single().Visible)
            act(f)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

    Private Sub Unregister(db As ServerDatabase)
        _f.Server._backend.Settings.ServerInfo.databases.Remove(db)
    End Sub

    Private Function Sql(db As ServerDatabase, text As String) As Object
        Using conn As New FbConnection(_f.Server._backend.Settings.connectionStringBuilderForDatabase(db).ToString), cmd As New FbCommand(text, conn)
            conn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Waits for the end report (complete or failure) of a task of that name and takes it.
    ''' </summary>
    Private Function Ended(taskname As String) As ServerTaskProgress
        Dim found As ServerTaskProgress = Nothing
        WaitFor(Function()
                    SyncLock _ends
                        found = _ends.FirstOrDefault(Function(r) r.taskname = taskname)
                        _ends.Remove(found)
                    End SyncLock
                    Return found IsNot Nothing
                End Function, 180)
        Return found
    End Function

    Private Shared Sub SelectFirstRow(f As MainForm)
        Dim grid = Find(Of DataGridView)(f, "DataGridView1")
        grid.CurrentCell = grid.Rows(0).Cells(0)
    End Sub

    ''' <summary>
    ''' Clicks a menu item, or a button on its tab once the window has no task running (else it only
    ''' tells the user it is busy), and answers the dialogs the click opens, in turn. A dialog beyond
    ''' the answers is closed and fails the test.
    ''' </summary>
    Private Shared Sub Click(f As MainForm, name As String, ParamArray answers As Action(Of Form)())
        Click(f, name, Function() True, answers)
    End Sub

    ''' <summary>
    ''' Clicks as above and goes on answering until done holds (dialogs the task's end opens).
    ''' </summary>
    Private Shared Sub Click(f As MainForm, name As String, done As Func(Of Boolean), ParamArray answers As Action(Of Form)())
        Dim left As New Queue(Of Action(Of Form))(answers)
        Dim seen As New List(Of Form)
        Dim extra As New List(Of String)
        Using t As New Windows.Forms.Timer() With {.Interval = 200}
            AddHandler t.Tick, Sub()
                                   ' A dialog still loading its data shows a loading window.
                                   If Application.OpenForms.OfType(Of LoadingForm)().Any() Then Return
                                   Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(w) w.Modal AndAlso w.Visible AndAlso Not seen.Contains(w))
                                   If dlg Is Nothing Then Return
                                   seen.Add(dlg)
                                   If left.Count > 0 Then
                                       left.Dequeue()(dlg)
                                   Else
                                       extra.Add(Text(dlg))
                                       dlg.Close()
                                   End If
                               End Sub
            t.Start()
            Dim item = Member(f, name)
            If TypeOf item Is ToolStripItem Then
                DirectCast(item, ToolStripItem).PerformClick()
            Else
                For Each busy In {"hasActiveServerTask", "hasActiveDatabaseTask"}
                    Dim field = GetType(MainForm).GetField(busy, BindingFlags.NonPublic Or BindingFlags.Instance)
                    WaitFor(Function() Not CBool(field.GetValue(f)))
                Next
                Dim b = DirectCast(item, Button)
                Dim page As Control = b.Parent
                While Not TypeOf page Is TabPage
                    page = page.Parent
                End While
                DirectCast(page.Parent, TabControl).SelectedTab = DirectCast(page, TabPage)
                b.PerformClick()
            End If
            WaitFor(done)
        End Using
        Assert.Empty(extra)
        Assert.Empty(left)
    End Sub

    ''' <summary>
    ''' A dialog's title and text (Mono's message box holds its text in a field).
    ''' </summary>
    Private Shared Function Text(dlg As Form) As String
        Return dlg.Text & ": " & String.Join(" ", dlg.GetType.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) x.GetValue(dlg)))
    End Function

    Private Shared Function PickFile(fileName As String) As Action(Of Form)
        Return Sub(dlg)
                   Descendants(dlg).OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                   DirectCast(Descendants(dlg).First(Function(c) c.Text = "Open"), Button).PerformClick()
               End Sub
    End Function

    Private Shared Sub Yes(dlg As Form)
        dlg.DialogResult = DialogResult.Yes
    End Sub

    Private Shared Function Rows(f As MainForm) As List(Of DatabaseExt)
        Return Find(Of DataGridView)(f, "DataGridView1").Rows.Cast(Of DataGridViewRow).Select(Function(r) DirectCast(r.DataBoundItem, DatabaseExt)).ToList()
    End Function

    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return DirectCast(f.Controls.Find(name, True).Single(), T)
    End Function

    Private Shared Function Descendants(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    ''' <summary>
    ''' A member of a window by its name (menu item, button, tool tip).
    ''' </summary>
    Private Shared Function Member(f As Form, name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>
    ''' Lets the window handle its messages (and the server's progress it invokes on itself) until done holds.
    ''' </summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 60)
        Dim until = Date.Now.AddSeconds(seconds)
        While Not done()
            Assert.True(Date.Now < until, "Timed out")
            Application.DoEvents()
            Thread.Sleep(50)
        End While
    End Sub
End Class
