' Runs the desktop window that manages a backend service on this machine. It connects over HTTP to
' a fixed localhost port and copies the service's database list, settings and backup settings into
' bound controls. User commands such as create, attach, detach, backup, restore, upgrade and
' maintenance go to the service through the client object in _bc. Long commands return a task ID.
' The client's ServerTaskProgress event is marshalled to the UI thread and split into server-level
' and database-level progress, which set busy flags, per-row status text and the heartbeat time.
' On completion the window refreshes from the service and runs any action registered for that task
' ID. Startup order matters: Load shows the progress pane, then Shown applies the saved language,
' connects (offering to start the Windows service), checks for updates and only then hides the
' pane.
Imports System.ComponentModel
Imports BackendServiceClient
Imports System.Linq
Imports System.IO
Imports System.Drawing
Imports System.Globalization
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Security.Principal
Imports System.Net
Imports System.Diagnostics
Imports ServiceStack.ServiceClient.Web
Public Class MainForm
    ''' <summary>
    ''' Created once, in the first successful RefreshServerInfo, and reused after that. It is
    ''' declared WithEvents so its ServerTaskProgress event reaches _bc_ServerTaskProgress. It stays
    ''' Nothing until Shown connects, and the command handlers assume it has been set.
    ''' </summary>
    Private WithEvents _bc As BackendClient
    Private _serverinfo As ServerInfo
    ''' <summary>
    ''' Local rows mirroring the server's databases. RefreshServerInfo updates existing entries in
    ''' place instead of rebuilding the list, so grid rows and the Status text set from task
    ''' progress survive every refresh.
    ''' </summary>
    Private _databases As SortableBindingList(Of DatabaseExt)
    Private _backupsettings As ServerBackupSettings
    ''' <summary>
    ''' Both settings objects are fetched in RefreshServerInfo. Handlers edit them in place and send
    ''' them back with setBackupSettings or SaveSettings.
    ''' </summary>
    Private _serversetting As ServerSettings

    ''' <summary>
    ''' Only UpdateUIFromServerInfo takes this lock; no other member in this class locks on it.
    ''' </summary>
    Private _lock As New Object()
    ''' <summary>
    ''' Created in Load. While it is visible, cboLang_SelectedValueChanged ignores selection
    ''' changes, which lets Shown set the saved language without saving it again.
    ''' </summary>
    Private _glasspane As ProgressPane = Nothing
    ''' <summary>
    ''' Maps a task ID returned by a client call to an action that runs once, when progress for that
    ''' ID reports complete. The entry is removed after it runs.
    ''' </summary>
    Private _taskCompletionHandlers As New Dictionary(Of String, Action)
    ''' <summary>
    ''' Set and cleared on the UI thread by btnMonitor_Click. MonitorLoop reads it on a pool thread
    ''' between its two-second sleeps.
    ''' </summary>
    Private _monitoring As Boolean = False

    Private hasActiveDatabaseTask As Boolean = False ' keep track if any tasks running so we can warn the user against concurrent tasks
    ''' <summary>
    ''' Set by UpdateServerStatus: True on any non-idle server progress and False on an "idle"
    ''' report. Most command handlers refuse to start while it is True.
    ''' </summary>
    Private hasActiveServerTask As Boolean = False

    ''' <summary>
    ''' Time of the last server-level progress event. It starts at form creation, so the heartbeat
    ''' icon shows success for the first 5 seconds before any event arrives.
    ''' </summary>
    Private _lastserverstatus As Date = DateTime.Now
    ''' <summary>
    ''' If the connection never succeeded, _bc is Nothing here; the resulting exception is swallowed
    ''' along with any error from Stop.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            _bc.Stop()
        Catch ex As Exception
            'don't care
        End Try
    End Sub

    ''' <summary>
    ''' Must run on the UI thread because it writes bound lists and controls. It fetches server
    ''' info, creates the client on first use, reconciles the local database list, then loads both
    ''' settings objects and repaints. Commands call it after changing state, and it also runs on
    ''' every task completion. Shown treats any exception escaping it as the service being
    ''' unreachable.
    ''' </summary>
    Private Sub RefreshServerInfo()
        _glasspane.SetStatus("Connecting... (Retrieving server info)")
        Dim srvurl As String = System.String.Format("http://{0}:{1}", "localhost", 55503)
        _serverinfo = BackendClient.ServerInfo(srvurl, 5)

        If _bc Is Nothing Then
            _glasspane.SetStatus("Connecting... (Creating Backend Client)")
            ' The URL that answered is stored in the server info passed to the constructor. Later
            ' refreshes reuse the existing client and skip this block.
            _serverinfo.server_url_restws = srvurl
            _bc = New BackendClient(_serverinfo, Me)
        End If

        _glasspane.SetStatus("Init...")
        If _databases Is Nothing Then ' initialize if not already
            _databases = New SortableBindingList(Of DatabaseExt)()
        End If
        ' Reconciliation runs in three passes. Example: with local IDs {A,B} and server IDs {B,C},
        ' B lands in copiedDBs and is updated in place, C lands in dbsToAdd and becomes a new row,
        ' and the removal pass drops A.
        Dim dbsToAdd As New List(Of ServerDatabase)() ' keep track which ones need to be added to UI since they could have come in from server
        Dim copiedDBs As New Dictionary(Of ServerDatabase, DatabaseExt)()
        Dim matchedDB As DatabaseExt = Nothing
        Dim _sdb As DatabaseExt
        Dim addedDB As DatabaseExt
        Dim found As Boolean
        For Each sdb As ServerDatabase In _serverinfo.databases
            found = False
            ' The whole local list is scanned with no early exit, so if an ID appeared twice the
            ' last match would be used.
            For Each _sdb In _databases
                If (sdb.ID = _sdb.ID) Then
                    found = True
                    matchedDB = _sdb
                End If
            Next
            If found = True Then
                copiedDBs(sdb) = matchedDB
            Else
                dbsToAdd.Add(sdb)
            End If
        Next
        For Each sdb As ServerDatabase In dbsToAdd
            addedDB = New DatabaseExt()
            PropertyTransfer(sdb, addedDB)
            _databases.Add(addedDB)
        Next
        ' Status is saved before PropertyTransfer and restored after it, so the progress text
        ' written by UpdateDatabaseStatus stays on the row across a refresh.
        For Each sdb As ServerDatabase In copiedDBs.Keys
            Dim oldstatus As String = copiedDBs(sdb).Status
            PropertyTransfer(sdb, copiedDBs(sdb))
            copiedDBs(sdb).Status = oldstatus
        Next

        ' remove any not on server
        For Each _sdb In New List(Of DatabaseExt)(_databases)
            found = False
            For Each _srvsdb As ServerDatabase In _serverinfo.databases
                If _sdb.ID = _srvsdb.ID Then
                    found = True
                End If
            Next
            If Not found Then
                _databases.Remove(_sdb)
            End If
        Next

        _glasspane.SetStatus("Getting Settings...")
        ' These calls go through _bc, which is why the client has to be created above before this
        ' point.
        _serversetting = _bc.GetSettings()
        _glasspane.SetStatus("Getting Backup Settings...")
        _backupsettings = _bc.getBackupSettings()
        _glasspane.SetStatus("Ready")
        ' The controls are repainted only after every field holds the newly fetched data.
        UpdateUIFromServerInfo()
    End Sub

    ''' <summary>
    ''' Pushes the fetched server info and settings into labels, buttons and binding sources. It
    ''' reads the fields set by RefreshServerInfo and does not call the service itself.
    ''' </summary>
    Private Sub UpdateUIFromServerInfo()
        SyncLock (_lock)
            ServerDatabaseBindingSource.DataSource = _databases
            ServerLicenseBindingSource.DataSource = _serverinfo.License
            If (_serverinfo.update_available) Then
                ' Example: an update dated 3 March at 14:05 shows "Update Available" and "03 Mar
                ' 2025 14:05" on two lines, in bold dark orange.
                lblUpdateAvail.Text = System.String.Format("Update Available" & vbCrLf + "{0:dd MMM yyyy HH:mm}", _serverinfo.update_available_date)
                lblUpdateAvail.Font = New Font(lblUpdateAvail.Font, FontStyle.Bold)
                lblUpdateAvail.ForeColor = Color.DarkOrange
            Else
                lblUpdateAvail.Text = "No Update Available"
                lblUpdateAvail.Font = New Font(lblUpdateAvail.Font, FontStyle.Regular)
                lblUpdateAvail.ForeColor = Color.Navy
            End If

            ' The activation button is hidden unless the license is retail. When it is shown, it
            ' is enabled only for a trial, so an activated retail license sees it greyed out.
            btnActivateRetail.Visible = False
            If (_serverinfo.License.IsRetailVersion) Then
                btnActivateRetail.Visible = True
                If (_serverinfo.License.IsTrial) Then
                    btnActivateRetail.Enabled = True
                Else
                    btnActivateRetail.Enabled = False
                End If
            End If

            bsBackupSettings.DataSource = _backupsettings

            lblDefaultDatabasePath.Text = _serversetting.DefaultDatabaseFolder
            lblDefaultDatabasePath.Links.Clear()
            ' The link spans the whole label text and carries the folder path as LinkData.
            ' lblDefaultDatabasePath_LinkClicked hands that path to Process.Start.
            lblDefaultDatabasePath.Links.Add(0, lblDefaultDatabasePath.Text.Length, _serversetting.DefaultDatabaseFolder)

            lblAppDataFolder.Text = _serversetting.AppFolder
            lblAppDataFolder.Links.Clear()
            lblAppDataFolder.Links.Add(0, lblAppDataFolder.Text.Length, _serversetting.AppFolder)

            If (_serversetting.ValvaNixBackup) Then
                lCloudBackupEnabled.Text = "Enabled"
                lCloudBackupEnabled.ForeColor = Color.DarkGreen
                bCloudbackupToggle.Text = "Disable"
            Else
                lCloudBackupEnabled.Text = "Disabled"
                lCloudBackupEnabled.ForeColor = Color.DarkRed
                bCloudbackupToggle.Text = "Enable"
            End If

            ' The counter is a Decimal in the settings and is converted to Long for display. CLng
            ' throws OverflowException for values beyond the Long range.
            lTransferred.Text = HumanizeBytes(CLng(_serversetting.ValvaNixBackupBytesTransferred))
            lLastCloudUpload.Text = System.String.Format("{0:dd MMM yyyy HH:mm:ss}", _serverinfo.ValvaNixBackupLastUploaded)

            lblFirebirdServerVersion.Text = _serverinfo.FirebirdVersion
            ' Mode text mapping: a missing mode shows "UNKNOWN". Any mode containing "classic" in
            ' any letter case, such as "SuperClassic", shows "Dedicated". Anything else, such as
            ' "SuperServer", shows "Shared".
            If _serverinfo.FirebirdMode Is Nothing Then
                lblFirebirdServerMode.Text = "UNKNOWN"
            ElseIf _serverinfo.FirebirdMode.ToLowerInvariant.Contains("classic") Then
                lblFirebirdServerMode.Text = "Dedicated"
            Else
                lblFirebirdServerMode.Text = "Shared"
            End If

        End SyncLock
    End Sub

    ''' <summary>
    ''' The pane is sized to the form and brought to the front, so it covers every control while it
    ''' is visible.
    ''' </summary>
    Private Sub ShowGlasspane()
        _glasspane.Visible = True
        _glasspane.Size = Me.Size
        _glasspane.BringToFront()
    End Sub

    Private Sub HideGlasspane()
        _glasspane.Visible = False
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shown later switches to the saved language when one is stored.
        System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo("en") ' force default to reference so everything is consistent

        _glasspane = New ProgressPane()
        _glasspane.Left = 0
        _glasspane.Top = 0
        Me.Controls.Add(_glasspane)

        ' Lets pending window messages run so the form paints before the pane is shown over it.
        Application.DoEvents()
        ShowGlasspane()
        _glasspane.SetBigStatus("SI Backend")
        _glasspane.SetStatus("Connecting...")
    End Sub

    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Guarded because the pane does not exist until Load has run; afterwards the pane keeps
        ' covering the whole form.
        If Not _glasspane Is Nothing Then
            _glasspane.Size = Me.Size
        End If
    End Sub

#Region "Checking Rights"

    ' Checks if Application is running with Admin rights
    Friend Shared ReadOnly Property IsAdmin() As Boolean
        Get
            ' Get the current windows user and put him into Principal
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent
            Dim principal As WindowsPrincipal = New WindowsPrincipal(identity)
            ' Check if  he is in the role of an Administrator
            Return principal.IsInRole(WindowsBuiltInRole.Administrator)
        End Get
    End Property

    ' Elevate Application to Administrator
    Friend Function ElevatedExecuteWithArgWait(ByVal args As String) As Boolean

        ' Starts a second copy of this same executable with the given arguments and blocks the UI
        ' thread until that copy exits. Shell execute is required for the "runas" verb, which
        ' makes Windows ask for elevation; an admin process starts the copy without the verb. If
        ' the user declines elevation, Process.Start throws, and the callers catch that. The
        ' function returns False on every path.
        Dim start As ProcessStartInfo = New ProcessStartInfo

        start.UseShellExecute = True
        start.WorkingDirectory = Environment.CurrentDirectory
        start.FileName = Application.ExecutablePath
        ' Supplies the operating system with the verb "runas", which indicates 
        ' that the process should be elevated
        If Not (IsAdmin) Then
            start.Verb = "runas"
        End If

        start.Arguments = args
        Dim prostart As Process = Process.Start(start)
        prostart.WaitForExit()

        Return False


    End Function

#End Region

    ''' <summary>
    ''' Startup sequence: apply the saved language, try to connect, check the Windows service if
    ''' that fails, connect again (the window closes if this fails), check for updates, handle
    ''' "/activate", then hide the pane.
    ''' </summary>
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        _glasspane.SetStatus("Language settings...")
        Application.DoEvents()
        Try
            ' A failure anywhere in this block leaves the "en" culture set in Load in place.
            bsCulture.DataSource = Culture.getList
            Dim langcode As String = My.Settings.langcode
            If Not String.IsNullOrEmpty(langcode) Then
                ' The pane is still visible here, so cboLang_SelectedValueChanged returns early
                ' and does not save the setting again. The culture switch below is done directly
                ' instead.
                cboLang.SelectedValue = langcode
                If System.Threading.Thread.CurrentThread.CurrentUICulture.Name <> langcode Then
                    System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(langcode)
                    Culture.RefreshFormLanguage(Me)
                End If
            End If
        Catch ex As Exception
            'probably nothing
        End Try


        _glasspane.SetStatus("Connecting to backend service...")
        Application.DoEvents()

        ' On this first attempt, any failure is taken to mean the service may not be running.
        Dim svcrunning As Boolean = False
        Try
            RefreshServerInfo()
            svcrunning = True
        Catch ex As Exception
            svcrunning = False
        End Try

        _glasspane.SetStatus("Testing windows service...")
        Application.DoEvents()
        If (svcrunning = False) Then 'maybe stopped
            Try
            ' Looks up the Windows service by name. If it is not running and the user agrees, an
            ' elevated copy of this program is run with "/start_backend_service", and this thread
            ' waits for that copy to exit before reconnecting.
            Dim m_srv As New System.ServiceProcess.ServiceController()
            m_srv.ServiceName = "sibackend"
            If m_srv.Status <> ServiceProcess.ServiceControllerStatus.Running Then
                If (MsgBox("The backend windows service is not running." & vbCrLf & "Try to start it now?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Si") = MsgBoxResult.Yes) Then
                    Try
                        ElevatedExecuteWithArgWait("/start_backend_service")
                    Catch ex As Exception
                        msgboxerror(ex.Message)
                        Me.Close()
                        Return
                    End Try

                End If
            End If
            Catch ex As Exception
                ' No service control here (Mono has none): the connect below reports the failure.
            End Try
        End If


        ' This second attempt decides whether the window stays open. Any failure shows a message
        ' and closes the form, with a specific hint when the TCP connection itself failed.
        Try
            RefreshServerInfo()
            lblVersionDate.Text = VersionInfo.BuildString
        Catch ex As WebException
            If ex.Status = WebExceptionStatus.ConnectFailure Then
                MsgBox("Could not connect to si backend service" & vbCrLf & vbCrLf & "If this is the first time running program try disabling antivirus/firewall software and reinstalling")
                Me.Close()
            Else
                MsgBox(ex.Message)
                Me.Close()
            End If
            ' Returning here stops the update check and pane hiding below from running on a form
            ' that is closing.
            Return
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Close()
            Return
        End Try
       
        Try
            ' Asks the service to check for an update, then refreshes so the update label reflects
            ' the result. Errors at this step are not reported.
            _bc.CheckUpdate()
            RefreshServerInfo()
        Catch ex As Exception
            'don't care
        End Try

        ' Testing for commandline argument
        For Each s As String In My.Application.CommandLineArgs
            ' "/activate" opens the retail activation dialog during startup, while the pane is
            ' still showing.
            If s = "/activate" Then
                btnActivateRetail_Click(Nothing, Nothing)
            End If
        Next

        ' Hiding the pane also lets the language combo's change handler act on user selections.
        HideGlasspane()
    End Sub

    Private Sub btnNewCompany_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewCompany.Click
        ' Refuses while a server task runs, and rejects an empty name before making any call. The
        ' name box is cleared only when CreateDatabase returns without throwing.
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Dim newname As String = fNewCompanyName.Text
        If String.IsNullOrEmpty((newname)) Then
            MsgBox("Company Name Required")
            Return
        End If

        Try
            _bc.CreateDatabase(newname)
            fNewCompanyName.Text = ""
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub btnDemoTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDemoTask.Click
        ' Starts a demonstration server task, guarded by the same server-task busy flag as the
        ' real commands.
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        _bc.DemoTask()
    End Sub

    Private Sub DetachDatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetachDatabaseToolStripMenuItem.Click
        Dim sdb As ServerDatabase
        ' Acts on the grid's current row, which the right-click handler moves to the clicked cell
        ' before showing the menu. This handler does not consult either busy flag.
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        If Not ConfirmSerious("Are you sure?") Then
            Return
        End If

        Try
            _bc.DatabaseClient.Detach(sdb.ID)
            RefreshServerInfo()
        Catch wse As WebServiceException
            ' HTTP 402 from the service is shown as a license message with an exclamation icon;
            ' other service errors are shown as plain errors.
            If wse.StatusCode = 402 Then
                MsgBox(wse.Message, MsgBoxStyle.Exclamation, "SI License")
            Else
                msgboxerror(wse.Message)
            End If
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub btnAttachDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAttachDatabase.Click
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Dim ofd As New OpenFileDialog()
        ofd.InitialDirectory = _serversetting.DefaultDatabaseFolder
        ofd.Filter = "Database Files (*.fdb)|*.fdb|All files (*.*)|*.* "
        ofd.ShowDialog(Me)

        Dim fn As String = ofd.FileName
        ' Cancelling the dialog leaves FileName empty, so nothing is sent.
        If String.IsNullOrEmpty(fn) Then Return

        Dim path As String = fn
        ' Example: picking "D:\Data\Acme.FDB" sends DatabasePath "D:\Data\Acme.FDB", with
        ' DatabaseName and Description both "acme" (the file name without extension, lower-cased).
        fn = System.IO.Path.GetFileNameWithoutExtension(fn)
        fn = fn.ToLowerInvariant()

        Dim sd As New ServerDatabase()
        sd.DatabasePath = path
        sd.Description = fn
        sd.DatabaseName = fn

        Try
            _bc.DatabaseClient.Attach(sd)
            RefreshServerInfo()
        Catch ex As WebServiceException
            ' Status 402 is reported as a license issue and 503 as a plain exclamation. Other
            ' WebServiceException codes go to msgboxerror.
            If (ex.StatusCode = 402) Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SI License")
            ElseIf (ex.StatusCode = 503) Then
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SI")
            Else
                msgboxerror(ex.Message)
            End If
        End Try
    End Sub

    Private Sub btnDBUpgrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBUpgrade.Click
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Try
            ' Switches to the first tab, where per-database progress rows show the upgrade as it
            ' runs.
            TabControl1.SelectedTab = TabPage1
            _bc.DatabasesUpgrade()
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub btnBackupAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupAll.Click
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Try
            _bc.Backup()
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' Sends the whole backup settings object and replaces the local copy with the one the
            ' service returns, then rebinds. The grid therefore always shows the server's version.
            ' The location and default-folder handlers call this directly after editing
            ' _backupsettings.
            _backupsettings = _bc.setBackupSettings(_backupsettings)
            bsBackupSettings.DataSource = _backupsettings
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub btnAddBackupLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddBackupLocation.Click
        Dim fld As New FolderBrowserDialog()
        fld.ShowDialog()
        ' On cancel, SelectedPath stays empty and nothing is added.
        If String.IsNullOrEmpty(fld.SelectedPath) Then Return

        Dim loc As New ServerBackupLocation()
        loc.Path = fld.SelectedPath

        ' Warn if user tries to use a mapped network drive
        If loc.Path.Contains(":") Then
            ' Only drive-letter paths, which contain a colon, are checked. UNC paths such as
            ' \\server\backup have no colon and skip the check. Example: a mapped "Z:\backup"
            ' reports DriveType.Network and is rejected.
            Dim di As System.IO.DriveInfo = My.Computer.FileSystem.GetDriveInfo(loc.Path)
            If (di.DriveType = DriveType.Network) Then
                msgboxerror("Can't use network drive! Due to a Windows restriction" & vbCrLf & "Use the UNC path eg. //myserver/backup instead. Browse to computer under network instead of the network drive")
                Return
            End If
        End If

        ' The location is added to the local object and saved at once; the grid then shows the
        ' service's returned copy.
        _backupsettings.Locations.Add(loc)
        btnSave_Click(Nothing, Nothing)
    End Sub

    Private Sub RemoveThisBackupLocationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveThisBackupLocationToolStripMenuItem.Click
        Dim srvbak As ServerBackupLocation
        ' Removes the location in the row under the last right-click after confirmation, then
        ' saves immediately through btnSave_Click.
        srvbak = LocationsDataGridView.CurrentRow.DataBoundItem
        If srvbak Is Nothing Then
            Return
        End If

        If Not ConfirmSerious("Are you sure?") Then
            Return
        End If

        _backupsettings.Locations.Remove(srvbak)
        btnSave_Click(Nothing, Nothing)

    End Sub

    Private Sub LocationsDataGridView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LocationsDataGridView.MouseDown
        Dim dgv As DataGridView = sender
        ' A right-click on a cell makes it current before the menu opens, so menu items that read
        ' CurrentRow act on the clicked row. Right-clicks outside cells show no menu.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim ht As DataGridView.HitTestInfo
            ht = dgv.HitTest(e.X, e.Y)
            If ht.Type = DataGridViewHitTestType.Cell Then
                dgv.CurrentCell = dgv.Item(ht.ColumnIndex, ht.RowIndex)
                ContextMenu_BackupLocations.Show(dgv, e.X, e.Y)
            End If
        End If
    End Sub

    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        Dim dgv As DataGridView = sender
        ' Same right-click pattern for the database grid and its context menu.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim ht As DataGridView.HitTestInfo
            ht = dgv.HitTest(e.X, e.Y)
            If ht.Type = DataGridViewHitTestType.Cell Then
                dgv.CurrentCell = dgv.Item(ht.ColumnIndex, ht.RowIndex)
                ContextMenuStrip1.Show(dgv, e.X, e.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the toolbar restore (dbid Nothing) and the per-row restore (dbid set). With no ID,
    ''' the user confirms restoring the file by name. With an ID, the target must still be in
    ''' _databases, and the user confirms replacing it by name. The ID, Nothing or not, is passed to
    ''' Restore unchanged.
    ''' </summary>
    Private Sub _restorebackup(ByVal dbid As String)
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Dim ofd As New OpenFileDialog()
        ofd.InitialDirectory = _serversetting.DefaultDatabaseFolder
        ' The filter accepts .bkp.7z, .bkp.gz and plain .bkp backups, plus all files.
        ofd.Filter = "Backup Files (*.bkp.7z;*.bkp.gz;*.bkp)|*.bkp.7z;*.bkp.gz;*.bkp|All files (*.*)|*.* "
        ofd.ShowDialog(Me)

        Dim fn As String = ofd.FileName
        If String.IsNullOrEmpty(fn) Then Return
        Dim fi As FileInfo = My.Computer.FileSystem.GetFileInfo(fn)

        If (String.IsNullOrEmpty(dbid)) Then
            If Not ConfirmSerious("Are you sure you want to restore " & fi.Name & "?") Then Return
        Else
            Dim database As DatabaseExt = Nothing
            For Each db As DatabaseExt In _databases
                ' The whole list is scanned with no early exit, so the last row with that ID is
                ' the one named in the prompt.
                If db.ID = dbid Then database = db
            Next
            If (database Is Nothing) Then
                msgboxExclaim("Could not find database by id")
                Return
            End If
            If Not ConfirmSerious("Are you sure you want to replace " & database.DatabaseName & " with " & fi.Name & "?") Then Return
        End If

        Try
            _bc.Restore(fn, dbid)
        Catch ex As Exception
            msgboxerror(ex)
        End Try


    End Sub

    Private Sub btnRestoreBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreBackup.Click
        _restorebackup(Nothing)
    End Sub

    Private Sub btnRenew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenew.Click
        ' The dialog receives the shared client and the current server info. The refresh
        ' afterwards picks up any license change it made.
        Dim frm As New LicenseRenewForm()
        frm._bc = _bc
        frm._serverinfo = _serverinfo
        frm.ShowDialog()
        RefreshServerInfo()
    End Sub

    Private Sub BackendBusyNotify()
        msgboxExclaim("Backend busy with a task please wait for it to complete before starting a new task")
    End Sub

    Private Sub btnDownloadUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadUpdate.Click
        ' Checks run in order: busy flag, retail license (no updates), license permission, then a
        ' prompt to force the update when none is flagged.
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        If (_serverinfo.License.IsRetailVersion) Then
            MsgBox("Retail version does not include program updates." & vbCrLf & "Contact BelbeTra (www.belbetra.co.za) to arrange for a program update", MsgBoxStyle.Exclamation, "SI")
            Return
        End If

        If (_serverinfo.License.ProgramUpdates <> True) Then
            MsgBox("Current License Does Not Allow Program Updates", MsgBoxStyle.Exclamation, "SI")
            Return
        End If

        If Not _serverinfo.update_available Then
            If Not ConfirmSerious("No new update detected. Are you sure you want to force an update?") Then Return

        End If

        Try
            ' The download runs as a server task. The installer is launched only from the
            ' completion handler, when progress for this task ID reports complete.
            Dim tid As String = _bc.DownloadUpdate()
            AddTaskCompletionHandler(tid, Sub()
                                              ' The installer path is the service's FileFolder
                                              ' joined with a backslash. Example: "C:\App\Files"
                                              ' gives "C:\App\Files\siBackend_Update.exe". A
                                              ' missing or zero-length file is reported instead of
                                              ' run.
                                              Dim prog As String = System.String.Format("{0}\siBackend_Update.exe", _serversetting.FileFolder)
                                              If My.Computer.FileSystem.FileExists(prog) Then
                                                  Dim fi As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(prog)
                                                  If (fi.Length = 0) Then
                                                      msgboxExclaim(String.Format("Update file zero size: {0}", prog))
                                                      Return
                                                  End If
                                                  ' Close raises FormClosing, which stops the client,
                                                  ' before Process.Start launches the installer.
                                                  Me.Close()
                                                  Process.Start(prog, "/passive /run /silent")
                                              Else
                                                  msgboxExclaim(String.Format("Update file does not exist: {0}", prog))
                                              End If
                                          End Sub)

        Catch ex As Exception
            msgboxerror(ex)
        End Try

    End Sub

    Private Sub AddTaskCompletionHandler(ByVal taskID As String, ByVal act As Action)
        ' Uses indexer assignment, so registering the same ID again replaces the earlier action
        ' instead of throwing.
        _taskCompletionHandlers(taskID) = act
    End Sub

    Private Sub lblDefaultDatabasePath_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblDefaultDatabasePath.LinkClicked
        ' LinkData is the folder path stored in UpdateUIFromServerInfo, which the shell opens.
        Process.Start(e.Link.LinkData)
    End Sub

    Private Sub lblUpdateAvail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblUpdateAvail.Click
        ' Runs a manual update check with the pane shown. Finally hides the pane whether or not
        ' the check fails. The message compares the latest available date with the installed build
        ' date.
        Try
            ShowGlasspane()
            _glasspane.SetStatus("Checking for new update")
            _glasspane.SetBigStatus("Checking for new update")
            _bc.CheckUpdate()
            RefreshServerInfo()
            Dim msg As String
            If _serverinfo.update_available Then
                msg = "Update Available"
            Else
                msg = "You have the latest version"
            End If
            msg = msg & vbCrLf & System.String.Format("The latest update available is {0:dd MMM yyyy HH:mm}", _serverinfo.update_available_date)
            msg = msg & vbCrLf & System.String.Format("Installed version {0:dd MMM yyyy HH:mm}", VersionInfo.BuildDate)
            MsgBox(msg, MsgBoxStyle.Information, "Si Backend")
        Catch ex As Exception
            msgboxerror(ex)
        Finally
            HideGlasspane()
        End Try
    End Sub

    Private Sub lblAppDataFolder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblAppDataFolder.LinkClicked
        Process.Start(e.Link.LinkData)
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread while _monitoring is True. Each pass fetches every local
    ''' database from the service and copies its transaction backlog and active-user count into the
    ''' bound rows.
    ''' </summary>
    Private Sub MonitorLoop()
        Dim lasterror As String = Nothing
        While _monitoring
            Try
                If Not _databases Is Nothing Then
                    Dim dbs As List(Of DatabaseExt) = Nothing
                    ' The snapshot is taken on the UI thread, so the bound list is never
                    ' enumerated while the UI thread is changing it.
                    Me.Invoke(Sub() dbs = New List(Of DatabaseExt)(_databases))
                    For Each _database As DatabaseExt In dbs
                        ' The network call happens on this worker thread, one request per database
                        ' per pass.
                        Dim srvdb As ServerDatabase = _bc.DatabaseClient.Retrieve(_database.ID)
                        Dim target As DatabaseExt = _database
                        ' Rows are written on the UI thread because the grid is bound to them.
                        ' Invoke waits, so each row is updated before the next database is
                        ' fetched.
                        Me.Invoke(Sub()
                                      target.TransactionBacklog = srvdb.TransactionBacklog
                                      target.ActiveUsers = srvdb.ActiveUsers
                                  End Sub)
                    Next
                End If
                ' A successful pass clears the remembered error, so a failure that comes back
                ' after recovery is shown again.
                lasterror = Nothing
            Catch ex As Exception
                ' Identical consecutive errors are shown once. For example, three passes failing
                ' with the same connection message open one error window, not three.
                If ex.Message <> lasterror Then
                    lasterror = ex.Message
                    Dim errmsg As String = System.String.Format("Monitoring: {0}", ex.Message)
                    Try
                        ' BeginInvoke does not wait for the window to show. It throws once the
                        ' form's handle is gone, and that exception is ignored.
                        Me.BeginInvoke(Sub() ErrorWindow.ShowError(errmsg))
                    Catch
                    End Try
                End If
            End Try

            ' Each pass waits 2000 ms after it finishes, so the real interval is two seconds plus
            ' the time the requests took.
            System.Threading.Thread.Sleep(2000)
        End While
        Try
            ' After monitoring stops, the two values on every row are blanked on the UI thread. If
            ' the form is already closed, Invoke fails and the error is ignored.
            Me.Invoke(Sub()
                          For Each _database As DatabaseExt In _databases
                              _database.TransactionBacklog = Nothing
                              _database.ActiveUsers = Nothing
                          Next
                      End Sub
      )

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnMonitor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMonitor.Click
        TransactionBacklog.Visible = True
        ActiveUsers.Visible = True
        ' Stopping only clears the flag. The loop exits after finishing its current pass and
        ' sleep, up to about two seconds later, and then blanks the values.
        If Not _monitoring Then
            _monitoring = True
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf MonitorLoop)
        Else
            _monitoring = False
            TransactionBacklog.Visible = False
            ActiveUsers.Visible = False
        End If
        If _monitoring Then
            btnMonitor.Text = "Stop Monitoring"
        Else
            btnMonitor.Text = "Start Monitoring"
        End If
    End Sub

    Private Sub DataGridView1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        ' Cancelling suppresses the grid's default error dialog for cell values it cannot display.
        e.Cancel = True
    End Sub

    Private Sub DatabaseMaintenanceSweepToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseMaintenanceSweepToolStripMenuItem.Click
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        Try
            ' The returned task ID is not registered, so the sweep's completion only updates the
            ' row status and refreshes.
            Dim tid As String = _bc.DatabaseSweep(sdb.ID)

        Catch ex As Exception
            msgboxerror(ex)
        End Try

    End Sub

    Private Sub RestoreBackupToThisDatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreBackupToThisDatabaseToolStripMenuItem.Click
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        ' Passing the row's ID makes the chosen backup replace this database instead of being
        ' restored as a new one.
        _restorebackup(sdb.ID)
    End Sub

    Private Sub btnActivateRetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivateRetail.Click
        ' Startup also calls this with Nothing arguments when "/activate" is given. The dialog is
        ' disposed, then a refresh updates the license section.
        Dim frm As New RetailRegisterForm()
        frm._bc = _bc
        frm.ShowDialog()
        frm.Dispose()
        RefreshServerInfo()
    End Sub

    Private Sub BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupThisDatabaseWithoutDocumentsImagesToolStripMenuItem.Click
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        ' Builds a one-database request on the default backup location with images excluded. When
        ' the task completes, its handler shows the compressed backup file in its folder.
        Dim req As New BackupOneRequest()
        req.Database = sdb
        req.BackupLocation = _backupsettings.MakeDefaultBackupLocation()
        req.BackupLocation.WithImages = False

        Try
            Dim tid As String = _bc.BackupOne(req)
            AddTaskCompletionHandler(tid, Sub()
                                              ShowInFolder(req.getBackupFilePathCompressed())
                                          End Sub)

        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub btnAddBackupLocationCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddBackupLocationCustom.Click
        ' The typed path, usually a UNC path, is added and saved without the drive-type check that
        ' the folder browser path goes through. Cancel or empty input returns.
        Dim path As String = InputBox("Enter backup path" & vbCrLf & "Usually a UNC path like \\Server\Folder", "Si+ Backend")
        If String.IsNullOrEmpty(path) Then Return
        Dim loc As New ServerBackupLocation()
        loc.Path = path
        _backupsettings.Locations.Add(loc)
        btnSave_Click(Nothing, Nothing)

    End Sub

    Private Sub lblHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHelp.Click
        OpenHelp("SI_Back_End", Nothing)
    End Sub

    Private Sub lblHelp_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHelp.MouseEnter
        lblHelp.BackColor = Color.White
    End Sub

    Private Sub lblHelp_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblHelp.MouseLeave
        lblHelp.BackColor = SystemColors.Control
    End Sub

    Private Sub cboLang_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLang.SelectedValueChanged
        ' Ignored before Load and while the pane is visible (startup, update check). Otherwise it
        ' saves the choice, switches the thread's UI culture and reapplies the form texts.
        If _glasspane Is Nothing Then Return
        If _glasspane.Visible Then Return
        If cboLang.SelectedValue Is Nothing Then Return
        My.Settings.langcode = CStr(cboLang.SelectedValue)
        System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(My.Settings.langcode)
        My.Settings.Save()
        Culture.RefreshFormLanguage(Me)
    End Sub

    Private Sub BackupThisDatabaseWithDocumentsImagesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupThisDatabaseWithDocumentsImagesToolStripMenuItem.Click
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        ' Identical to the handler without images, except that WithImages is True.
        Dim req As New BackupOneRequest()
        req.Database = sdb
        req.BackupLocation = _backupsettings.MakeDefaultBackupLocation()
        req.BackupLocation.WithImages = True

        Try
            Dim tid As String = _bc.BackupOne(req)
            AddTaskCompletionHandler(tid, Sub()
                                              ShowInFolder(req.getBackupFilePathCompressed())
                                          End Sub)

        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub OpenThisBackupLocationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenThisBackupLocationToolStripMenuItem.Click
        Dim srvbak As ServerBackupLocation
        srvbak = LocationsDataGridView.CurrentRow.DataBoundItem
        If srvbak Is Nothing Then
            Return
        End If

        Try
            ' Opens the location's path in the shell. A failure, such as an unreachable share,
            ' shows the path together with the error text.
            System.Diagnostics.Process.Start(srvbak.Path)
        Catch ex As Exception
            msgboxerror(System.String.Format("Could not open:{0}", srvbak.Path) & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub bArchive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bArchive.Click

        ' Looks for Archiver.exe beside this program and closes this window only after the
        ' archiver has started. If the file is absent, nothing is launched.
        Dim p As String = My.Computer.FileSystem.CombinePath(My.Application.Info.DirectoryPath, "Archiver.exe")
        Dim fi As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(p)
        If Not fi.Exists Then
            msgboxExclaim("Archiver.exe missing")
            Return
        End If

        Try
            System.Diagnostics.Process.Start(fi.FullName)
            Me.Close()
        Catch ex As Exception
            msgboxerror(System.String.Format("Could not start:{0}", fi.FullName) & vbCrLf & ex.Message)
        End Try

    End Sub

    Private Sub bGetExclusiveDatabaseUse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bGetExclusiveDatabaseUse.Click
        ' Refuses while a server task runs; the request goes out after switching to the database
        ' tab.
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Try
            TabControl1.SelectedTab = TabPage1
            _bc.GetExclusiveDatabaseUse()
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a task class name into readable text. Example: "DatabaseBackupTask" becomes
    ''' "DatabaseBackup" once "Task" is removed, then "Database Backup" after the regex. Every
    ''' occurrence of "Task" is removed, not only a suffix. Null or empty input gives "".
    ''' </summary>
    Private Function TaskNameToDescription(ByVal tn As String) As String
        If String.IsNullOrEmpty(tn) Then Return ""
        tn = tn.Replace("Task", "")
        ' Adds a space after a lowercase letter that precedes an uppercase one, and after an
        ' uppercase letter that starts another capital-then-lowercase run. Example: "SQLBackup"
        ' becomes "SQL Backup".
        tn = Regex.Replace(tn, "([a-z](?=[A-Z])|[A-Z](?=[A-Z][a-z]))", "$1 ")
        Return tn
    End Function

    Private Sub UpdateDatabaseStatus(ByVal stp As ServerTaskProgress)
        ' An "idle" report only clears the database busy flag; it carries no row to update.
        If stp.taskname = "idle" Then
            hasActiveDatabaseTask = False
            Return
        End If

        hasActiveDatabaseTask = True

        For Each db As DatabaseExt In _databases
            If db.ID = stp.database.ID Then
                ' Example: taskname "DatabaseSweepTask" with status "50%" shows "Database
                ' Sweep:50%" on the matching row. A failure also marks the row for dark-red
                ' formatting and opens an error window.
                db.Status = System.String.Format("{0}:{1}", TaskNameToDescription(stp.taskname), stp.status)
                db.StatusIsError = stp.failure
                If stp.failure Then
                    ErrorWindow.ShowError(System.String.Format("Database:{0}", db.DatabaseName) & vbCrLf & db.Status)
                End If
            End If
        Next
        If stp.complete Then
            ' When complete set the datastatus to something more meaningful
            For Each db As DatabaseExt In _databases
                If db.ID = stp.database.ID Then
                    ' On completion the progress text becomes, for example, "Database Sweep:
                    ' Done". RefreshServerInfo keeps each row's Status, so this text survives the
                    ' refresh that follows.
                    db.Status = System.String.Format("{0}: Done", TaskNameToDescription(stp.taskname))
                End If
            Next
            RefreshServerInfo()
            If _taskCompletionHandlers.ContainsKey(stp.taskid) Then
                Dim act As Action = _taskCompletionHandlers(stp.taskid)
                Try
                    act.Invoke()
                Catch ex As Exception
                    msgboxerror(ex)
                Finally
                    ' The entry is removed in Finally, so the action runs at most once even if it
                    ' throws.
                    _taskCompletionHandlers.Remove(stp.taskid)
                End Try
            End If
        End If
    End Sub

    Private Sub tmrBacklog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBacklog.Tick

        ' Heartbeat: a server progress event within the last 5 seconds shows the success icon; a
        ' longer silence shows the warning icon.
        If (DateTime.Now - _lastserverstatus).TotalSeconds < 5 Then
            pictureHeartbeat.Image = My.Resources.x16_success
        Else
            pictureHeartbeat.Image = My.Resources.x16_warning
        End If

    End Sub


    Private Sub UpdateServerStatus(ByVal stp As ServerTaskProgress)
        ' Every server-level report, idle or not, counts as a heartbeat for tmrBacklog_Tick.
        _lastserverstatus = DateTime.Now
        If stp.taskname = "idle" Then
            ' When idle, the service's status text becomes the heartbeat icon's tooltip, and the
            ' task label keeps its last text.
            ToolTip1.SetToolTip(pictureHeartbeat, stp.status)
            hasActiveServerTask = False
            Return
        End If

        hasActiveServerTask = True
        lServerTaskStatus.Text = System.String.Format("{0}: {1}", TaskNameToDescription(stp.taskname), stp.status)
        If stp.failure Then
            lServerTaskStatus.ForeColor = Color.DarkRed
            ErrorWindow.ShowError(lServerTaskStatus.Text)
        Else
            lServerTaskStatus.ForeColor = Color.Black
        End If

        If stp.complete Then
            ' The refresh runs before the completion action, so actions see current server info
            ' and settings. An example is the update handler reading FileFolder.
            RefreshServerInfo()

            If _taskCompletionHandlers.ContainsKey(stp.taskid) Then
                Dim act As Action = _taskCompletionHandlers(stp.taskid)
                Try
                    act.Invoke()
                Catch ex As Exception
                    msgboxerror(ex)
                Finally
                    _taskCompletionHandlers.Remove(stp.taskid)
                End Try


            End If
        End If

        Try
            ' If the conversion fails or the value lies outside the bar's range, the exception is
            ' ignored and the bar keeps its previous value.
            prgServerTaskStatus.Value = Convert.ToInt32(stp.percentage)
        Catch ex As Exception
        End Try


    End Sub

    Private Sub UpdateStatus(ByVal stp As ServerTaskProgress)
        ' Only an exact "Server" tasktype counts as server progress. Any other value, including
        ' Nothing, is handled as database progress.
        If (stp.tasktype = "Server") Then
            UpdateServerStatus(stp)
        Else
            UpdateDatabaseStatus(stp)
        End If
    End Sub

    Private Sub _bc_ServerTaskProgress(ByVal stp As BackendServiceClient.ServerTaskProgress) Handles _bc.ServerTaskProgress
        ' The client may raise this event off the UI thread. Invoke runs the update there
        ' synchronously, so the raising thread waits until the UI has handled it.
        If Me.InvokeRequired Then
            Me.Invoke(Sub() UpdateStatus(stp))
        Else
            UpdateStatus(stp)
        End If

    End Sub

    Private Sub bCloudbackupToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bCloudbackupToggle.Click
        Dim ns As System.Xml.Linq.XNamespace = System.Xml.Linq.XNamespace.Get("")
        Dim tn As System.Xml.Linq.XName = ns.GetName("t")

        ' A ClientID is required before either direction of the toggle. Disabling asks for
        ' confirmation; enabling shows the service terms.
        If String.IsNullOrEmpty(_serverinfo.ClientID) Then
            msgboxExclaim("A valid ClientID required")
            Return
        End If

        If (_serversetting.ValvaNixBackup = True) Then
            If Not ConfirmSerious("Are you sure?") Then
                Return
            End If
            _serversetting.ValvaNixBackup = False
        Else
            ' Builds the terms as the text of an element named "t" in the empty namespace; its
            ' Value is the concatenated text.
            Dim s As New System.Xml.Linq.XElement(tn)
            s.Add(vbLf & "By enabling this service you consent to the terms of the service." & vbLf & vbLf & "Your data is protected with 256-bit AES encryption and SSL/TLS transport security." & _
                  "                                  " & vbLf & "We store your data encrypted on our server with multiple layers of security and redundency." & vbLf & vbLf & _
                  "THE SERVICE IS PROVIDED ""AS IS"". TO THE FULLEST EXTENT PERMITTED BY LAW, NEITHER CUSTOMER NOR BELLAFEN AND ITS AFFILIATES, SUPPLIERS AND DISTRIBUTORS MAKE ANY WARRANTY OF ANY KIND, WHETHER EXPRESS, IMPLIED, STATUTORY OR OTHERWISE, INCLUDING WARRANTIES OF MERCHANTABILITY, FITNESS FOR A PARTICULAR USE OR NON-INFRINGEMENT. " & vbLf & _
                  "CUSTOMER IS RESPONSIBLE FOR MAINTAINING AND BACKING UP ANY STORED DATA. " & vbLf & "                                  ")
            Dim msg As String = s.Value
            msg = msg.Trim() 'make sure user can see the start of the message without scrolling
            If Not ConfirmSerious(msg) Then
                Return
            End If
            _serversetting.ValvaNixBackup = True
        End If

        ' The flag is already changed on the local object. The whole settings object is saved, and
        ' the UI is redrawn from local copies without fetching again.
        Try
            _bc.SaveSettings(_serversetting)
            UpdateUIFromServerInfo()
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub bResetTransferCounter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bResetTransferCounter.Click
        Try
            ' Zeroes the counter locally and saves it. The label is then redrawn from the local
            ' value.
            _serversetting.ValvaNixBackupBytesTransferred = Decimal.Zero
            _bc.SaveSettings(_serversetting)
            UpdateUIFromServerInfo()
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub bDemoFailure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDemoFailure.Click
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If
        _bc.DemoFailureTask()
    End Sub

    Private Sub bPrestashop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPrestashop.Click
        ' Switches tab before checking. This handler tests the database-task flag, not the
        ' server-task flag.
        TabControl1.SelectedTab = TabPage1
        If (hasActiveDatabaseTask = True) Then
            BackendBusyNotify()
            Return
        End If
        _bc.TaskPrestashop()
    End Sub

    Private Sub bScheduler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bScheduler.Click
        ' Starts the scheduler check task with no busy-flag check.
        _bc.TaskCheckScheduler()
    End Sub

    Private Sub PropertiesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If
        ' After the dialog, the refresh updates rows in place. ResetBindings(False) makes the grid
        ' reread their values.
        Dim frm As New DatabasePropertiesForm
        frm._bc = _bc
        frm.Go(sdb)
        frm.ShowDialog(Me)
        frm.Dispose()
        RefreshServerInfo()
        ServerDatabaseBindingSource.ResetBindings(False)
    End Sub

    Private Sub bRebuildIndexes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRebuildIndexes.Click
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Try
            ' Refuses while a server task runs, and shows the database tab so the per-row progress
            ' of the all-database index rebuild is visible.
            TabControl1.SelectedTab = TabPage1
            _bc.AllDatabaseRebuildIndexes()
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub bDemoDBTaskFailure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDemoDBTaskFailure.Click
        ' Demonstration of a failing database task, guarded by the server-task flag.
        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If
        _bc.DemoDBFailureTask()
    End Sub

    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        Try
            ' Only the Status column is styled. Rows whose StatusIsError was set by a failed
            ' progress report turn dark red. Any exception, such as a row not bound to
            ' DatabaseExt, is ignored and the default style is kept.
            If (DataGridView1.Columns(e.ColumnIndex).Name.Equals("Status")) Then
                Dim _db As DatabaseExt = DirectCast(DataGridView1.Rows(e.RowIndex).DataBoundItem, DatabaseExt)

                If _db Is Nothing Then
                    Return
                End If

                If _db.StatusIsError Then
                    e.CellStyle.ForeColor = Color.DarkRed
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MakeSafeCopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakeSafeCopyToolStripMenuItem.Click
        Dim _db As ServerDatabase
        _db = DataGridView1.CurrentRow.DataBoundItem
        If _db Is Nothing Then
            Return
        End If

        ' Requests a copy of the selected database. When the task completes, its handler shows the
        ' copy's file name in its folder.
        Dim req As New DatabaseSafeCopyRequest()
        req.Database = _db

        Try
            Dim tid As String = _bc.DatabaseSafeCopy(req)
            AddTaskCompletionHandler(tid, Sub()
                                              ShowInFolder(req.getSafeCopyFileName())
                                          End Sub)

        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub bFirebirdModeSuperServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bFirebirdModeSuperServer.Click
        Try
            ' Both mode buttons are disabled for the whole operation and re-enabled in Finally,
            ' including after the early returns. The install directory is only tested for Nothing.
            bFirebirdModeSuperServer.Enabled = False
            bFirebirdModeSuperClassic.Enabled = False
            Dim d As String = GetInstallDirectory()
            If d Is Nothing Then
                msgboxExclaim("Could not detect SI installation directory!")
                Return
            End If

            If Not ConfirmSerious("This will terminate any active connections - Please make sure everybody is logged out before continuing") Then
                Return
            End If

            Try
                ' Runs an elevated copy of this program with the switch argument and waits for it.
                ' Errors are shown, but the refresh below still runs so the mode label reflects
                ' the result.
                ElevatedExecuteWithArgWait("/SwitchFirebirdModeSuperServer")
            Catch ex As Exception
                msgboxerror(ex.Message)
            End Try
            RefreshServerInfo()
        Finally
            bFirebirdModeSuperServer.Enabled = True
            bFirebirdModeSuperClassic.Enabled = True
        End Try

    End Sub

    Private Sub bFirebirdModeSuperClassic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bFirebirdModeSuperClassic.Click
        Try
            ' Same flow as the other mode button. Afterwards the label shows "Dedicated" when the
            ' reported mode contains "classic".
            bFirebirdModeSuperServer.Enabled = False
            bFirebirdModeSuperClassic.Enabled = False

            Dim d As String = GetInstallDirectory()
            If d Is Nothing Then
                msgboxExclaim("Could not detect SI installation directory!")
                Return
            End If

            If Not ConfirmSerious("This will terminate any active connections - Please make sure everybody is logged out before continuing") Then
                Return
            End If

            Try
                ElevatedExecuteWithArgWait("/SwitchFirebirdModeSuperClassic")
            Catch ex As Exception
                msgboxerror(ex.Message)
            End Try
            RefreshServerInfo()
        Finally
            bFirebirdModeSuperServer.Enabled = True
            bFirebirdModeSuperClassic.Enabled = True
        End Try
    End Sub


    Private Sub bRepairTool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRepairTool.Click

        ' Launches DatabaseRepairRebuild.exe from the program's folder. Unlike the archiver
        ' button, this window stays open.
        Dim p As String = My.Computer.FileSystem.CombinePath(My.Application.Info.DirectoryPath, "DatabaseRepairRebuild.exe")
        Dim fi As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(p)
        If Not fi.Exists Then
            msgboxExclaim("DatabaseRepairRebuild.exe missing")
            Return
        End If

        Try
            System.Diagnostics.Process.Start(fi.FullName)
        Catch ex As Exception
            msgboxerror(System.String.Format("Could not start:{0}", fi.FullName) & vbCrLf & ex.Message)
        End Try


    End Sub

    Private Sub bBrowseDefaultBackupFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bBrowseDefaultBackupFolder.Click
        Dim fld As New FolderBrowserDialog()
        ' Pre-selects the current default backup path. A chosen folder goes through the same
        ' network-drive check, then is saved at once.
        fld.SelectedPath = _backupsettings.DefaultBackupPath
        fld.ShowDialog()
        If String.IsNullOrEmpty(fld.SelectedPath) Then Return

        Dim path As String = fld.SelectedPath
        If path.Contains(":") Then
            Dim di As System.IO.DriveInfo = My.Computer.FileSystem.GetDriveInfo(path)
            If (di.DriveType = DriveType.Network) Then
                msgboxerror("Can't use network drive! Due to a Windows restriction" & vbCrLf & "Use the UNC path eg. //myserver/backup instead. Browse to computer under network instead of the network drive")
                Return
            End If
        End If

        _backupsettings.DefaultBackupPath = fld.SelectedPath
        btnSave_Click(Nothing, Nothing)
    End Sub

    Private Sub CheckStockLevelsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckStockLevelsToolStripMenuItem.Click
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        Try
            ' The returned task ID is not registered, so completion only updates the row status
            ' and refreshes.
            Dim tid As String = _bc.StockCheckStockLevels(sdb.ID)

        Catch ex As Exception
            msgboxerror(ex)
        End Try

    End Sub

    Private Sub CloudBackupUploadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloudBackupUploadToolStripMenuItem.Click
        Dim sdb As ServerDatabase
        ' Reads the selected row before checking the busy flag, then asks the service to upload
        ' that database's cloud backup.
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Try
            _bc.DatabaseCloudBackupUpload(sdb.ID)
        Catch ex As Exception
            msgboxerror(ex)
        End Try

    End Sub

    Private Sub RecalcIndexesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecalcIndexesToolStripMenuItem.Click
        ' Rebuilds indexes for the selected database only, after the server-task busy check.
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Try
            _bc.DatabaseRebuildIndexes(sdb.ID)
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub BrisaVexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrisaVexToolStripMenuItem.Click
        ' Starts this per-database task for the selected row using the same pattern: row check,
        ' server-task busy check, then the client call.
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Try
            _bc.Task_brisaVex(sdb.ID)
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub

    Private Sub PrestashopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrestashopToolStripMenuItem.Click
        ' Same pattern for this per-database task: row check, server-task busy check, then the
        ' call with the row's ID.
        Dim sdb As ServerDatabase
        sdb = DataGridView1.CurrentRow.DataBoundItem
        If sdb Is Nothing Then
            Return
        End If

        If (hasActiveServerTask = True) Then
            BackendBusyNotify()
            Return
        End If

        Try
            _bc.TaskPrestashopDB(sdb.ID)
        Catch ex As Exception
            msgboxerror(ex)
        End Try
    End Sub
End Class
