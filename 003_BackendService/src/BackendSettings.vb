' Holds the backend's persistent configuration and license state. Load starts from defaults and
' replaces them with the decrypted, deserialized backend.settings file if one is present. It then
' applies overrides from settings.ini and fills ServerInfo with this machine's host name, IPv4
' addresses, fixed service URLs and Firebird details. Save serializes and encrypts the whole
' object back to backend.settings under a shared lock. GetLicense builds a License from the stored
' file or key plus an encrypted first-use date, and ValidateLicense summarizes it into
' ServerInfo.License.
Imports ServiceStack.Text
Imports BackendServiceClient
Imports System.IO
Imports System.Security.Cryptography
Imports FirebirdSql.Data.FirebirdClient
Imports csharpworkarounds

' Global configuration class..
Public Class BackendSettings
	Public Property ServerInfo As ServerInfo
	Public Property Backup As ServerBackupSettings
	Public Property DefaultDatabasePath As String
	Public Property ServerBroadcastEnabled As Boolean = True
	Private Shared _lock As New Object
	''' <summary>
	''' Every access makes sure the folder under the common application data directory exists,
	''' creating it when needed; the other path properties build on it the same way.
	''' </summary>
	Public Shared ReadOnly Property AppPath As String
		Get
			Dim mypath As String = My.Computer.FileSystem.CombinePath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "sibackend")
			If Not My.Computer.FileSystem.DirectoryExists(mypath) Then
				My.Computer.FileSystem.CreateDirectory(mypath)
			End If
			Return mypath
		End Get
	End Property

	Public Shared ReadOnly Property FallbackDefaultDatabasePath As String
		Get
			Dim _defaultDatabasePath As String
			_defaultDatabasePath = My.Computer.FileSystem.CombinePath(AppPath, "databases")
			If Not My.Computer.FileSystem.DirectoryExists(_defaultDatabasePath) Then
				My.Computer.FileSystem.CreateDirectory(_defaultDatabasePath)
			End If
			Return _defaultDatabasePath
		End Get
	End Property
	Public Shared ReadOnly Property ServerFilePath As String
		Get
			Dim ff As String
			ff = My.Computer.FileSystem.CombinePath(AppPath, "files")
			If Not My.Computer.FileSystem.DirectoryExists(ff) Then
				My.Computer.FileSystem.CreateDirectory(ff)
			End If
			Return ff
		End Get
	End Property
	''' <summary>
	''' Private, so instances come from Load or the deserializer; these defaults remain when no
	''' settings file exists or it cannot be read.
	''' </summary>
	Private Sub New()
		Backup = New ServerBackupSettings
		ServerInfo = New ServerInfo
		DefaultDatabasePath = FallbackDefaultDatabasePath
	End Sub
	''' <summary>
	''' Runs on every Load, so network and server details are recomputed from the current machine
	''' rather than taken from the saved file.
	''' </summary>
	Private Sub PopulateServerInfo()
		Dim hostname As String
		' When Backend.IsAdmin is false, localhost is used both for address lookup and in every
		' advertised URL.
		If Backend.IsAdmin Then
			hostname = My.Computer.Name
		Else
			hostname = "localhost"
		End If

		' Cleared first so a reload does not pile up entries; only IPv4 addresses are then kept.
		ServerInfo.IPaddresses.Clear()
		For Each ip As System.Net.IPAddress In System.Net.Dns.GetHostEntry(hostname).AddressList()
			If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
				Console.WriteLine("IP: {0}", ip.ToString)
				ServerInfo.IPaddresses.Add(ip.ToString)
			End If
		Next
		ServerInfo.server_id = ServerMachineID
		ServerInfo.server_hostname = hostname
		ServerInfo.server_url_restws = String.Format("http://{0}:{1}", hostname, 55503)
		ServerInfo.server_url_pub = String.Format("tcp://{0}:{1}", hostname, 55501)
		ServerInfo.server_firebird = hostname
		' Must be set before the connection builder below, which reads server_firebird_port.
		ServerInfo.server_firebird_port = 55504
		ServerInfo.version = VersionInfo.BuildVersion.ToString()
		ServerInfo.update_available = False
		ServerInfo.update_available_date = VersionInfo.BuildDate
		' A new ServerDatabase is used here only to reach the local Firebird server for its
		' version and mode.
		Dim fbcs = connectionStringBuilderForDatabase(New ServerDatabase)
		ServerInfo.FirebirdVersion = FirebirdServerInfo.Version(fbcs)
		ServerInfo.FirebirdMode = FirebirdServerInfo.Mode(fbcs)
		' A saved backup path that no longer exists falls back to a backup folder inside the
		' default database path.
		If Not Directory.Exists(Me.Backup.DefaultBackupPath) Then
			Me.Backup.DefaultBackupPath = Path.Combine(Me.DefaultDatabasePath, "backup")
		End If

		' serverUID is generated once and saved at once, so it stays the same across restarts,
		' while the hardware ID is recomputed on each load.
		If String.IsNullOrEmpty(Me.ServerInfo.serverUID) Then
			Me.ServerInfo.serverUID = AppCore.Utils.UUID()
			Me.Save()
		End If
		Me.ServerInfo.serverHardwareID = AppCore.Utils.uniqueHardwareID3Stable()
	End Sub
	Private _ServerMachineID As String = Nothing
	''' <summary>
	''' Computed on first access and cached for the life of this instance.
	''' </summary>
	Private ReadOnly Property ServerMachineID As String
		Get
			If _ServerMachineID Is Nothing Then
				_ServerMachineID = AppCore.Utils.uniqueHardwareID()
			End If
			Return _ServerMachineID
		End Get
	End Property
	''' <summary>
	''' A missing or unreadable settings file is logged and the defaults are kept; settings.ini
	''' errors are logged the same way, and PopulateServerInfo always runs last.
	''' </summary>
	Public Shared Function Load() As BackendSettings
		Dim this As New BackendSettings
		Dim ff As String = My.Computer.FileSystem.CombinePath(AppPath, "backend.settings")
		If LockedFileReaderWriter.FileExists(ff) Then
			Try
				Dim d As String = LockedFileReaderWriter.ReadFile(ff)
				d = DecryptString(d)
				this = TypeSerializer.DeserializeFromString(Of BackendSettings)(d)

			Catch ex As Exception
				LogException(ex, "")
			End Try
		End If
		ff = My.Computer.FileSystem.CombinePath(AppPath, "settings.ini")
		If My.Computer.FileSystem.FileExists(ff) Then
			Try
				Dim settings As New IniParser(ff)
				Dim dbpath As String = settings.GetSetting("general", "defaultdatabasepath")
				' The path is taken only if the directory exists; otherwise the earlier value
				' remains.
				If My.Computer.FileSystem.DirectoryExists(dbpath) Then
					this.DefaultDatabasePath = dbpath
				End If
				Dim sbe As String = settings.GetSetting("general", "server.broadcast.enabled")
				' Broadcasting stays on unless the key is present and equals FALSE, so a missing
				' key or any other value enables it.
				this.ServerBroadcastEnabled = True
				If (sbe IsNot Nothing) Then
					If sbe = "FALSE" Then
						this.ServerBroadcastEnabled = False
					End If
				End If
			Catch ex As Exception
				LogException(ex, "")
			End Try
		End If
		this.PopulateServerInfo()
		Return this
	End Function
	''' <summary>
	''' license_more holds the encrypted first-use date: if it is absent, today is stored and saved;
	''' otherwise it is decrypted and parsed. A license file wins over a license key, and with
	''' neither an empty License is returned without a date or expiry check.
	''' </summary>
	Public Function GetLicense() As AppCore.License
		Dim v As Nullable(Of Date) = Nothing
		Dim lic As New AppCore.License
			If Me.ServerInfo.License.license_more Is Nothing Then
				v = Date.Today  ' Now we started
				ServerInfo.License.license_more = EncryptString(AppCore.Utils.date2string( CType(v, Date)))
				Me.Save()
			Else
				Dim t As String = DecryptString(Me.ServerInfo.License.license_more)
				v = AppCore.Utils.string2date(t)
			End If

		If Not String.IsNullOrEmpty(Me.ServerInfo.License.license_file) Then
			lic = AppCore.License.ForLicenseFile(Me.ServerInfo.License.license_file)
		ElseIf Not String.IsNullOrEmpty(Me.ServerInfo.License.license_key) Then
			lic = AppCore.License.ForLicenseKey(Me.ServerInfo.License.license_key, Nothing)
		Else
			lic = New AppCore.License
			Dim NewLic As New AppCore.LicenseV2
			Return lic
		End If
		lic.license_date = v
		lic.CheckExpiry()
		Return lic
	End Function
	''' <summary>
	''' Later checks override earlier ones, so their order decides the final Status. Example: an
	''' expired trial on a retail build ends as Activation Required with Valid False. A license for
	''' 2 companies with 3 counted databases ends as More companies than licensed.
	''' </summary>
	Public Sub ValidateLicense(lic As AppCore.License)
		Dim lic1 As ServerLicense
		lic1 = ServerInfo.License
		lic1.Valid = lic.isValid
		If (lic1.Valid) Then
			If lic.IsTrialLicense Then
				lic1.Status = "Trial"
			Else
				lic1.Status = "Valid"
			End If
		Else
			lic1.Status = lic.isNotValidReason
		End If
		lic1.Expires = String.Format("{0} {1}", lic.ExpiryDateStr, lic.ExpiredReason)
		If lic.Expired Then
			lic1.Status = "Expired"
			lic1.Valid = False
		End If
		If Me.ServerInfo.DatabaseCountForLicensing > lic.CompanyCount Then
			lic1.Status = "More companies than licensed"
			lic1.Valid = False
		End If
		lic1.Companies = lic.CompanyCount
		lic1.Computers = lic.ComputerCount
		lic1.LicenseRequestCode = AppCore.LicenseV1.RequestCode
		lic1.VariantStr = lic.ProgramVariantString
		lic1.license_key_date = lic.license_date
		lic1.license_lastdate = lic.license_datelast
		lic1.IsRetailVersion = AppCore.License.IsRetailVersion
		lic1.IsTrial = lic.IsTrialLicense
		' Status changes here but Valid does not, so a retail trial that is otherwise valid keeps
		' Valid True.
		If lic1.IsRetailVersion And lic1.IsTrial Then
			lic1.Status = "Activation Required"
		End If
		If lic1.IsRetailVersion Then
			lic1.VariantStr = "Retail:" & lic1.VariantStr
		End If
		lic1.MaxAuditNo = lic.MaxAuditNo
		lic1.TrialAuditNoLeft = lic.TrialAuditNoLeft
		lic1.ProgramUpdates = lic.Modules.ProgramUpdates
		lic1.Modules = lic.Modules.ToDictionary
	End Sub

	''' <summary>
	''' Deletes the starter or express license file in AppPath when the matching retail variant is
	''' detected.
	''' </summary>
	Public Shared Sub UpgradeFromRetail()
		If AppCore.License.IsRetailVersionStarter Then
			My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.CombinePath(AppPath, "starter.lic"))
		End If
		If AppCore.License.IsRetailVersionExpress Then
			My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.CombinePath(AppPath, "express.lic"))
		End If
	End Sub
	''' <summary>
	''' Unchanged encrypted content skips the write. If the file is in use by another process, the
	''' method sleeps one second and calls itself again; SyncLock is reentrant for the same thread,
	''' so the nested call does not block. Other IO errors propagate.
	''' </summary>
	Public Sub Save()
		SyncLock _lock
			Try
				Dim ff As String = My.Computer.FileSystem.CombinePath(AppPath, "backend.settings")
				Dim s As String = TypeSerializer.SerializeToString(Of BackendSettings)(Me)
				s = EncryptString(s)

				If LockedFileReaderWriter.FileExists(ff) Then
					Dim old As String = LockedFileReaderWriter.ReadFile(ff)
					If s = old Then
						Exit Sub
					End If
				End If
				LockedFileReaderWriter.WriteFile(ff, s)
			Catch ex As IO.IOException
				If ex.Message.Contains("being used by another process") Then
					Threading.Thread.Sleep(1000)
					Save()
				Else
					Throw
				End If
			End Try
		End SyncLock
	End Sub
	''' <summary>
	''' Always targets the Firebird server on the loopback address at the configured port, with
	''' pooling off and UTF8; only the database path varies between calls.
	''' </summary>
	Public Function connectionStringBuilderForDatabase(database As ServerDatabase) As  FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder
        Dim cs As New FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder
		cs.Database = database.DatabasePath
		cs.UserID = "SYSDBA"
		cs.Password = AppCore.InstallSettings.FirebirdPassword()
		cs.DataSource = "127.0.0.1"
		cs.Port = ServerInfo.server_firebird_port
		cs.Pooling = False
		cs.Charset = "UTF8"
		Return cs
	End Function
End Class
