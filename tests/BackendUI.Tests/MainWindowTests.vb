Imports System.Reflection
Imports System.Threading
Imports BackendService
Imports BackendServiceClient
Imports BackendUI
Imports Xunit

''' <summary>
''' The main window against the real backend server (ServerFixture): shown as the program shows it, it
''' connects to localhost:55503 and fills itself; its buttons and menu items reach the server's routes.
''' </summary>
<Collection("server")>
Public Class MainWindowTests
    Private ReadOnly _f As ServerFixture

    Public Sub New(f As ServerFixture)
        _f = f
    End Sub

    <Fact>
    Public Sub Window_FillsItsDatabasesLicenceAndSettingsFromTheServer()
        Dim db = Register("shown")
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
        Dim db = Register("swept")
        Dim reports As New Concurrent.ConcurrentQueue(Of ServerTaskProgress)
        Dim h As BackendCore.TaskStatusEventHandler = Sub(ts) reports.Enqueue(ts)
        AddHandler _f.Server._backend.TaskStatus, h
        Try
            WithWindow(Sub(f)
                           Dim grid = Find(Of DataGridView)(f, "DataGridView1")
                           grid.CurrentCell = grid.Rows(0).Cells(0)
                           DirectCast(Member(f, "DatabaseMaintenanceSweepToolStripMenuItem"), ToolStripMenuItem).PerformClick()
                           WaitFor(Function() reports.Any(Function(r) r.complete AndAlso r.database IsNot Nothing AndAlso r.database.ID = db.ID AndAlso r.taskname.Contains("Sweep")))
                           WaitFor(Function() Rows(f).Single().Status = "Database Sweep And Index Selectivity Update: Done")
                       End Sub)
        Finally
            RemoveHandler _f.Server._backend.TaskStatus, h
            Unregister(db)
        End Try
    End Sub

    <Fact>
    Public Sub Attach_ADatabaseMadeByDataSchemaJoinsTheGrid()
        Dim made = _f.NewDatabase("Attached")
        Try
            WithWindow(Sub(f)
                           ' The user picks the file in the attach button's file dialog.
                           Using pick As New Windows.Forms.Timer() With {.Interval = 200}
                               AddHandler pick.Tick, Sub()
                                                         Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(w) w IsNot f AndAlso w.Visible AndAlso Descendants(w).Any(Function(c) c.Text = "Open"))
                                                         If dlg Is Nothing Then Return
                                                         pick.Stop()
                                                         Descendants(dlg).OfType(Of ComboBox).Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = made.DatabasePath
                                                         DirectCast(Descendants(dlg).First(Function(c) c.Text = "Open"), Button).PerformClick()
                                                     End Sub
                               pick.Start()
                               Find(Of Button)(f, "btnAttachDatabase").PerformClick()
                           End Using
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

    Private Function Register(name As String) As ServerDatabase
        Dim db = _f.NewDatabase(name)
        _f.Server._backend.Settings.ServerInfo.databases.Add(db)
        Return db
    End Function

    Private Sub Unregister(db As ServerDatabase)
        _f.Server._backend.Settings.ServerInfo.databases.Remove(db)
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
    ''' A component of the window that is no control (menu item, tool tip).
    ''' </summary>
    Private Shared Function Member(f As MainForm, name As String) As Object
        Return GetType(MainForm).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f)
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
