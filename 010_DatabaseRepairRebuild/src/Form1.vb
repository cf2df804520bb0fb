' Runs check, repair, rebuild, upgrade and user-disconnect operations on a Firebird database file
' chosen in the form, passing the path and connection settings to DataSchema.DatabaseRebuild or
' DataSchema.DatabaseRepair objects. Each button handler disables the action groups and reads the
' port, username and password from install.ini under the machine-wide application data folder.
' Repair tools also get the server bin folder from the 32-bit registry view. The work runs on the
' UI thread, and Finally re-enables the groups. Progress text comes back through a callback into
' lStatus and TextBox1. Repair and rebuild end by renaming the original file aside with a
' timestamp and moving the new file into its path.
Imports System.Data.SqlClient
Imports System.IO

Imports BackendServiceClient
Imports BackendServiceClient.API
Imports System.Runtime.InteropServices
Imports FirebirdSql.Data.FirebirdClient
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports Microsoft.Extensions.Configuration
Imports Microsoft.Extensions.Configuration.Ini
Imports System.Security.Principal

Public Class Form1

    ''' <summary>
    ''' Checks the current Windows token for membership in the built-in Administrators role;
    ''' ElevatedExecuteWithArgWait uses it to decide whether the relaunch needs the runas verb.
    ''' </summary>
    Friend Shared ReadOnly Property IsAdmin As Boolean
        Get
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent
            Dim principal As New WindowsPrincipal(identity)
            Return principal.IsInRole(WindowsBuiltInRole.Administrator)
        End Get
    End Property

    '' Must be a WinForm because it will self spawn
    Friend Function ElevatedExecuteWithArgWait(ByVal args As String) As Boolean
        'Launch itself as Administrator
        Dim proc As New ProcessStartInfo()
        ' UseShellExecute must be True for the runas verb to take effect; runas is how Windows
        ' raises the elevation prompt.
        proc.UseShellExecute = True
        proc.WorkingDirectory = Environment.CurrentDirectory
        proc.FileName = Application.ExecutablePath

        ' When already elevated, the child starts without a prompt. If the user declines the
        ' prompt, Process.Start throws, and the Start, Stop or Restart wrapper that called this
        ' handles the exception.
        If Not IsAdmin Then proc.Verb = "runas"

        proc.Arguments = args
        Dim elevatedCopy = Process.Start(proc)
        ' Blocks the calling UI thread until the child instance finishes its service switch, so
        ' the next status line and the next step run only after the service command ends. The
        ' child's exit code is not read.
        elevatedCopy.WaitForExit()

        Return False
    End Function

#Region "Do Bindings"
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Items are ServerDatabase objects added by GoFillDatabase. Picking one copies its
        ' DatabasePath into fDB, which every action reads through GetDatabasePath.
        If ComboBox1.SelectedItem Is Nothing Then Exit Sub
        Dim dbInf As ServerDatabase = CType(ComboBox1.SelectedItem, ServerDatabase)
        fDB.Text = dbInf.DatabasePath
    End Sub

    Public Sub SetDoubleBuffer(ctl As Control, DoubleBuffered As Boolean)
        ' DoubleBuffered is a protected member of Control, so it is set through reflection with
        ' the NonPublic and Instance flags.
        GetType(Control).InvokeMember("DoubleBuffered", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.SetProperty, Nothing, ctl, New Object() {DoubleBuffered})
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '' Rapidly appending to TextBox is very slow so try this method
        SetDoubleBuffer(TextBox1, True)

    End Sub

    Private Sub bMissingData_Click(sender As Object, e As EventArgs) Handles bMissingData.Click
        Try
            ' Disabling the groups first keeps a second button from starting while this one runs.
            ' That matters because the work runs on the UI thread and DoEvents in the callback
            ' still lets clicks through.
            LockForm()

            Dim rebuilder As New DataSchema.DatabaseRebuild() With {
                .Callback = Sub(m)
                                ' Invoke runs the update on the UI thread. DoEvents repaints the
                                ' label and log between steps of a long operation.
                                Me.Invoke(Sub()
                                              Me.lStatus.Text = m
                                              Me.TextBox1.AppendText(m & vbCrLf)
                                              Application.DoEvents()

                                          End Sub)

                            End Sub
            }

            ' Throws NoticeException when fDB is empty, and MsgBoxError then shows a plain warning
            ' without a stack trace.
            Dim dbfn As String = GetDatabasePath()

            ' Each getter reads install.ini again, so a missing or empty key throws before any
            ' database work begins.
            rebuilder.FirebirdPort = GetFirebirdPort()
            rebuilder.Username = GetFirebirdUsername()
            rebuilder.Password = GetFirebirdPassword()

            rebuilder.CheckMissingData(dbfn)
        Catch ex As Exception
            MsgBoxError(ex)

        Finally
            UnlockForm()
        End Try

    End Sub

    Private Sub fMissingDataBackupFilenameBrowse_Click(sender As Object, e As EventArgs) Handles fMissingDataBackupFilenameBrowse.Click

        Dim OpenFileDialog1 As New OpenFileDialog()

        OpenFileDialog1.Filter = "Uncompressed Backup Files(*.bkp)|*.bkp|All files (*.*)|*.*"

        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        ' The chosen backup is used by bRebuild_Click as the source for a known-good working copy.
        fMissingDataBackupFilename.Text = OpenFileDialog1.FileName

    End Sub

    Private Sub bRebuildIndexes_Click(sender As Object, e As EventArgs) Handles bRebuildIndexes.Click
        Try
            LockForm()

            Dim rebuilder As New DataSchema.DatabaseRebuild() With {
                .Callback = Sub(m)
                                Me.Invoke(Sub()
                                              Me.lStatus.Text = m
                                              Me.TextBox1.AppendText(m & vbCrLf)
                                              Application.DoEvents()

                                          End Sub)

                            End Sub
            }

            Dim dbfn As String = GetDatabasePath()

            rebuilder.FirebirdPort = GetFirebirdPort()
            rebuilder.Username = GetFirebirdUsername()
            rebuilder.Password = GetFirebirdPassword()

            rebuilder.RebuildIndexes(dbfn)

            AppendStatus("Rebuild Indexes Complete")

        Catch ex As Exception
            MsgBoxError(ex)

        Finally
            UnlockForm()
        End Try
    End Sub

    Private Sub bUpgrade_Click(sender As Object, e As EventArgs) Handles bUpgrade.Click
        Try
            LockForm()

            Dim rebuilder As New DataSchema.DatabaseRebuild() With {
                .Callback = Sub(m)
                                Me.Invoke(Sub()
                                              Me.lStatus.Text = m
                                              Me.TextBox1.AppendText(m & vbCrLf)
                                              Application.DoEvents()

                                          End Sub)

                            End Sub
            }

            Dim dbfn As String = GetDatabasePath()

            rebuilder.FirebirdPort = GetFirebirdPort()
            rebuilder.Username = GetFirebirdUsername()
            rebuilder.Password = GetFirebirdPassword()

            rebuilder.Upgrade(dbfn)

            AppendStatus("Upgrade Complete")

        Catch ex As Exception
            MsgBoxError(ex)

        Finally
            UnlockForm()
        End Try
    End Sub

    Private Sub DisconnectUsers()

        Try

            '' We need to use the rebulder class to disconnect
            AppendStatus("Disconnecting Users")

            ' No Callback is set, so messages from inside DisconnectUsers do not reach the log;
            ' only the two AppendStatus lines around the call appear.
            Dim rebuilder As New DataSchema.DatabaseRebuild()

            rebuilder.FirebirdPort = GetFirebirdPort()
            rebuilder.Username = GetFirebirdUsername()
            rebuilder.Password = GetFirebirdPassword()

            Dim dbfn As String = GetDatabasePath()

            rebuilder.DisconnectUsers(dbfn)

            AppendStatus("Disconnected Users")

        Catch exx As Exception
            ' Wrapping the error in NoticeException makes MsgBoxError show only its message.
            ' Nothing is rethrown, so the Catch in bDisconnectUsers_Click never sees these
            ' failures.
            MsgBoxError(New NoticeException(exx.Message))
        End Try

    End Sub

    Private Sub bDisconnectUsers_Click(sender As Object, e As EventArgs) Handles bDisconnectUsers.Click
        Try
            LockForm()

            DisconnectUsers()
        Catch ex As Exception
            MsgBoxError(ex)

        Finally
            UnlockForm()

        End Try

    End Sub

    Private Sub bUpgradeForce_Click(sender As Object, e As EventArgs) Handles bUpgradeForce.Click
        Try
            LockForm()

            AppendStatus("Upgrade Force Start")

            Dim rebuilder As New DataSchema.DatabaseRebuild() With {
                .Callback = Sub(m)
                                Me.Invoke(Sub()
                                              Me.lStatus.Text = m
                                              Me.TextBox1.AppendText(m & vbCrLf)
                                              Application.DoEvents()

                                          End Sub)

                            End Sub
            }

            Dim dbfn As String = GetDatabasePath()

            rebuilder.FirebirdPort = GetFirebirdPort()
            rebuilder.Username = GetFirebirdUsername()
            rebuilder.Password = GetFirebirdPassword()

            rebuilder.ForceUpgrade(dbfn)

            AppendStatus("Upgrade Force Complete")

        Catch ex As Exception
            MsgBoxError(ex)

        Finally
            UnlockForm()
        End Try
    End Sub

    Private Sub bSQL_Click(sender As Object, e As EventArgs) Handles bSQL.Click

        Try
            ' The SQL window is modeless and gets a builder for the file currently in fDB. The
            ' form is not locked, so other actions can run while it is open.
            Dim frm As New RunSQLForm With {
                .ConnectionStringBuilder = GetConnectionStringBuilder()
            }
            frm.Show()

        Catch ex As Exception
            MsgBoxError(ex)
        End Try
    End Sub
#End Region

#Region "Test Framework"

    ''' <summary>
    ''' Marks expected, user-facing errors. MsgBoxError matches this exact type and shows only the
    ''' message.
    ''' </summary>
    Public Class NoticeException
        Inherits Exception

        Public Sub New(ByVal m As String)
            MyBase.New(m)
        End Sub
    End Class

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The database list is requested only after the form is visible, so the window appears
        ' without waiting for the backend.
        GoFillDatabase()
    End Sub

    Private Sub LockForm()
        GroupBoxActions.Enabled = False
        groupTroubleshooting.Enabled = False
        GroupBox2.Enabled = False
        GroupBox4.Enabled = False
        Application.DoEvents()
    End Sub

    Private Sub UnlockForm()
        GroupBoxActions.Enabled = True
        groupTroubleshooting.Enabled = True
        GroupBox2.Enabled = True
        GroupBox4.Enabled = True
        Application.DoEvents()
    End Sub

    Private Sub GoFillDatabase()
        ComboBox1.Enabled = False

        ' The Async Sub lambda lets the Task finish at the first Await, so t tracks only the start
        ' of the work. Any exception, including a failed list request, is swallowed, and ComboBox1
        ' then stays disabled.
        Dim t = New Task(Async Sub()
                             Try
                                 Dim bc As New BackendServerAPIClient
                                 Dim colDB = Await bc.GetDatabaseListAsync()

                                 ' Items are added through Invoke because the code after the Await
                                 ' may resume on a pool thread.
                                 Me.Invoke(Sub()
                                               Me.ComboBox1.Items.Clear()
                                               For Each db In colDB
                                                   Me.ComboBox1.Items.Add(db)
                                               Next
                                               Me.ComboBox1.Enabled = True
                                           End Sub)
                             Catch ex As Exception
                             End Try

                         End Sub)

        t.Start()

    End Sub

#End Region

#Region "Helper Functions"

    Private Sub RenameDamaged(fn As String)
        Dim fns As String = Path.GetFileNameWithoutExtension(fn)
        ' The time uses underscores because colons are not allowed in Windows file names. For
        ' C:\data\shop.fdb4 this gives "shop damaged yyyy-MM-dd HH_mm.FDB4" in C:\data, filled
        ' with the current date and time.
        Dim fn_dam As String = $"{fns} damaged {Date.Now:yyyy-MM-dd HH_mm}.FDB4"
        Dim fqfn_dam As String = Path.Combine(Path.GetDirectoryName(fn), fn_dam)

        AppendStatus($"Rename damaged file {fn} to {fqfn_dam}")
        ' File.Move throws if that name already exists. A second rename within the same minute
        ' therefore fails, and the new file is not moved in.
        IO.File.Move(fn, fqfn_dam)
    End Sub

    Private Sub RenameRepairedToPrimary(workingfn As String, actualfn As String)
        AppendStatus($"Rename repaired file {workingfn} to {actualfn}")
        ' Must run after RenameDamaged, because the destination is the original path and File.Move
        ' does not overwrite.
        IO.File.Move(workingfn, actualfn)
    End Sub

    Private Sub AppendStatus(m As String)
        ' Skips updates before the window handle exists, because Invoke needs a handle; messages
        ' sent that early are dropped.
        If Me.IsHandleCreated Then
            Me.Invoke(Sub()
                          Me.lStatus.Text = m
                          Me.TextBox1.AppendText(m & vbCrLf)
                          Application.DoEvents()

                      End Sub)
        End If
    End Sub

    Private Function GetFirebirdBinPath() As String
        '' HKEY_LOCAL_MACHINE\Software\Wow6432Node\blah
        Dim localMachine32 As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32)
        Using localMachine32
            Using key As RegistryKey = localMachine32.OpenSubKey("Software\\BelbeTra 3.0")
                If (key Is Nothing) Then
                    Throw New Exception("Could not detect installation")
                End If

                Dim value As Object = key.GetValue("InstallLocation")
                key.Close()

                If (value Is Nothing) Then
                    Throw New Exception("Could not detect installation directory")
                End If

                ' Each of the three checks throws its own message: no key, no InstallLocation
                ' value, or a folder missing on disk.
                If (Not System.IO.Directory.Exists(CStr(value))) Then
                    Throw New Exception("installation directory does not exist")
                End If

                Return Path.Combine(CStr(value), "Backend\dbserver")
            End Using
        End Using
    End Function

    Private ReadOnly Property BackendSettingFolder() As String
        Get
            ' CommonApplicationData is machine-wide, so all users share one install.ini.
            Dim pdata As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            Return Path.Combine(pdata, "sibackend")
        End Get
    End Property

    Private Function GetFirebirdUsername() As String
        ' AddIniFile without the optional flag makes Build throw when install.ini is missing. The
        ' key install:FirebirdUsername reads FirebirdUsername from the [install] section.
        Dim builder As IConfigurationBuilder = New ConfigurationBuilder().AddIniFile(Path.Combine(BackendSettingFolder, "install.ini"))
        Dim configurationRoot As IConfigurationRoot = builder.Build()

        Dim s As String = configurationRoot("install:FirebirdUsername")
        If String.IsNullOrEmpty(s) Then
            Throw New Exception("Could not detect Firebird Username")
        End If

        Return s
    End Function

    Private Function GetFirebirdPassword() As String
        Dim builder As IConfigurationBuilder = New ConfigurationBuilder().AddIniFile(Path.Combine(BackendSettingFolder, "install.ini"))
        Dim configurationRoot As IConfigurationRoot = builder.Build()

        Dim s As String = configurationRoot("install:FirebirdPassword")
        If String.IsNullOrEmpty(s) Then
            Throw New Exception("Could not detect Firebird Password")
        End If

        Return s
    End Function

    Private Function GetFirebirdPort() As Integer
        Dim builder As IConfigurationBuilder = New ConfigurationBuilder().AddIniFile(Path.Combine(BackendSettingFolder, "install.ini"))
        Dim configurationRoot As IConfigurationRoot = builder.Build()

        Dim s As String = configurationRoot("install:FirebirdPort")
        If String.IsNullOrEmpty(s) Then
            Throw New Exception("Could not detect Firebird Port")
        End If

        ' Convert.ToInt32 throws for non-numeric text or values outside Int32, so a bad port fails
        ' the action before any connection.
        Return Convert.ToInt32(s)
    End Function

    Private Function GetDatabasePath() As String
        ' Only emptiness is checked. Whether the file exists is left to the operation that
        ' receives the path.
        If String.IsNullOrEmpty(fDB.Text) Then Throw New NoticeException("Database Filename Required")

        Return fDB.Text
    End Function

    Private Function GetConnectionStringBuilder() As FbConnectionStringBuilder
        ' Points at the local server on the configured port. Pooling is off, so a closed
        ' connection is released rather than kept idle in a pool.
        Return New FbConnectionStringBuilder With {
            .DataSource = "127.0.0.1",
            .Port = GetFirebirdPort,
            .Database = GetDatabasePath,
            .UserID = GetFirebirdUsername,
            .Password = GetFirebirdPassword,
            .Charset = "UTF8",
            .Pooling = False
        }
    End Function

#End Region

    Private Sub bCheck_Click(sender As Object, e As EventArgs) Handles bCheck.Click
        Try
            LockForm()

            '' Double Check
            Dim rebuilder As New DataSchema.DatabaseRepair() With {
                .Callback = AddressOf AppendStatus,
                .FirebirdBinPath = GetFirebirdBinPath(),
                .Username = GetFirebirdUsername(),
                .Password = GetFirebirdPassword()
            }

            ' DatabaseRepair gets the tools folder rather than a port. Its messages go straight to
            ' AppendStatus, which already marshals through Invoke.
            Dim dbfn As String = GetDatabasePath()

            rebuilder.Check(dbfn)

            AppendStatus("Check Complete")

        Catch ex As Exception
            MsgBoxError(ex)

        Finally
            UnlockForm()
        End Try

    End Sub

    Private Sub bRebuild_Click(sender As Object, e As EventArgs) Handles bRebuild.Click
        Try
            LockForm()

            ' The path is read before the service restart, so an empty fDB aborts with a notice
            ' before anything is touched.
            Dim dbfn As String = GetDatabasePath()

            '' Restart Firebird
            RestartFirebird()

            '' Rebuild
            Dim rebuilder As New DataSchema.DatabaseRebuild() With {
                .Callback = Sub(m)
                                Me.Invoke(Sub()
                                              Me.lStatus.Text = m
                                              Me.TextBox1.AppendText(m & vbCrLf)
                                              Application.DoEvents()

                                          End Sub)

                            End Sub
            }

            rebuilder.FirebirdPort = GetFirebirdPort()
            rebuilder.Username = GetFirebirdUsername()
            rebuilder.Password = GetFirebirdPassword()
            rebuilder.FirebirdPort = GetFirebirdPort()

            Dim fPath As FileInfo = New FileInfo(dbfn)
            ' For D:\db\shop.fdb4, fn is "shop" and newPath is D:\db\shop_rebuilt.fdb4. The
            ' rebuild writes there and leaves the source file unchanged until the renames.
            Dim fn = fPath.Name.Replace(fPath.Extension, "")
            Dim newPath As String = Path.Combine(fPath.DirectoryName, $"{fn}_rebuilt.fdb4")

            Dim fMissingBackupFile As String = fMissingDataBackupFilename.Text
            Dim workingdbfn As String = Nothing

            '' Working
            If Not String.IsNullOrWhiteSpace(fMissingBackupFile) Then
                '' First we need to build the working test copy (Ensure the backup has no problems)
                Dim repairer As New DataSchema.DatabaseRepair()

                repairer.Callback = AddressOf AppendStatus
                repairer.FirebirdBinPath = GetFirebirdBinPath()

                Dim fbkpath As FileInfo = New FileInfo(fMissingBackupFile)

                Dim fnb = fbkpath.Name.Replace(fbkpath.Extension, "")
                ' For a backup E:\bk\shop.bkp, workingdbfn becomes shop_KnownGoodWorkingCopy.fdb
                ' in the database's folder, not in the backup's folder.
                workingdbfn = Path.Combine(fPath.DirectoryName, $"{fnb}_KnownGoodWorkingCopy.fdb")

                ' The backup is restored into the working file before the rebuild, which receives
                ' that file as its third argument.
                repairer.Restore(fMissingBackupFile, workingdbfn)
            End If

            ' workingdbfn stays Nothing when no backup file was chosen.
            rebuilder.Rebuild(dbfn, newPath, workingdbfn)

            ' The renames happen only after Rebuild returns; if it throws, the original file stays
            ' in place.
            RenameDamaged(dbfn)

            RenameRepairedToPrimary(newPath, dbfn)

            AppendStatus("Rebuild Complete")
        Catch ex As Exception
            MsgBoxError(ex)

        Finally
            UnlockForm()
        End Try

    End Sub

    Private Sub MsgBoxError(ex As Exception)
        ' This is an exact type comparison, so a class derived from NoticeException would get the
        ' full error treatment.
        If ex.GetType() Is GetType(NoticeException) Then
            MsgBox(ex.Message, vbExclamation)
            Exit Sub
        End If
        AppendStatus("---- ERROR BEGIN ------")
        ' The stack trace goes to the log as well as the message box, so it can be copied from
        ' TextBox1.
        AppendStatus(ex.Message & vbCrLf & ex.StackTrace.ToString())
        AppendStatus("---- ERROR END ------")

        MsgBox(ex.Message & vbCrLf & ex.StackTrace.ToString(), vbExclamation)

    End Sub

    Private Sub bRepair_Click(sender As Object, e As EventArgs) Handles bRepair.Click
        Try
            LockForm()

            Dim dbfn As String = GetDatabasePath()

            '' Repair
            Dim repairer As New DataSchema.DatabaseRepair() With {
                .Callback = AddressOf AppendStatus,
                .FirebirdBinPath = GetFirebirdBinPath(),
                .Username = GetFirebirdUsername(),
                .Password = GetFirebirdPassword(),
                .StartFirebird = AddressOf StartFirebird,
                .StopFirebird = AddressOf StopFirebird
            }

            ' The repairer is given StartFirebird and StopFirebird to call. It returns the path of
            ' the repaired file, which replaces the original once the damaged file is renamed.
            Dim newRepairedFN As String = repairer.Repair(dbfn)

            RenameDamaged(dbfn)

            RenameRepairedToPrimary(newRepairedFN, dbfn)

            AppendStatus("Repair Complete")

        Catch ex As Exception
            MsgBoxError(ex)

        Finally
            UnlockForm()
        End Try
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click

        Dim OpenFileDialog1 As New OpenFileDialog()

        OpenFileDialog1.Filter = "Database Files(*.fdb4)|*.fdb4|All files (*.*)|*.*"

        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        fDB.Text = OpenFileDialog1.FileName

    End Sub

    Private Sub RestartFirebird()
        Try
            AppendStatus("Restarting Firebird Service...")

            ' A failure here, such as a declined elevation prompt, is shown as a notice, and
            ' bRebuild_Click carries on with the rebuild.
            ElevatedExecuteWithArgWait("/RestartFirebirdService")

            AppendStatus("Restarted")

        Catch exx As Exception
            MsgBoxError(New NoticeException(exx.Message))
        End Try
    End Sub

    Private Sub StartFirebird()
        Try
            AppendStatus("Starting Firebird Service...")

            ' Errors are shown and swallowed, so a failed start does not surface to the repairer
            ' that called this.
            ElevatedExecuteWithArgWait("/StartFirebirdService")

            AppendStatus("Started")

        Catch exx As Exception
            MsgBoxError(New NoticeException(exx.Message))
        End Try
    End Sub

    Private Sub StopFirebird()
        Try
            AppendStatus("Stopping Firebird Service...")

            ElevatedExecuteWithArgWait("/StopFirebirdService")

            AppendStatus("Stopped")

        Catch exx As Exception
            ' Unlike the start and restart wrappers, this one rethrows a failed stop as
            ' NoticeException, so the failure reaches the repairer that called it.
            Throw New NoticeException(exx.Message)
        End Try
    End Sub

End Class
