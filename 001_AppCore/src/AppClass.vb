Imports FirebirdSql.Data.FirebirdClient
Imports BackendServiceClient

''' <summary>
''' The application object for one company database on one backend server. A program builds it,
''' calls Start (database version check, licence, settings store) and then Login. Every data
''' context reaches the database, the settings and the licence through it.
''' </summary>
Public Class AppClass

    Public ReadOnly Property ServerInfo As ServerInfo
    Public ReadOnly Property ServerDb As ServerDatabase
    Public ReadOnly Property DatabaseName As String

    ''' <summary>
    ''' Given by a LoginResponse; otherwise the connection is built from ServerInfo and ServerDb.
    ''' </summary>
    Private ReadOnly _connectionString As String = Nothing
    Private ReadOnly _databasePath As String = Nothing

    ''' <summary>
    ''' Set to False before Start to skip the database version check.
    ''' </summary>
    Public Property __CheckDatabaseVersion As Boolean = True

    Public Property siConfig As SmartConfig
    Public Property siLicense As License

    ''' <summary>
    ''' Employee number of the logged-in user; 0 when nobody is logged in.
    ''' </summary>
    Public Property UserLoggedInNo As Integer = 0

    Private _machineno As Integer = 0
    Private _machineLoggedIn As Boolean = False

    Public Sub New(si As ServerInfo, db As ServerDatabase)
        ServerInfo = si
        ServerDb = db
        DatabaseName = db.DatabaseName
        _databasePath = db.DatabasePath
    End Sub

    Public Sub New(lr As API.LoginResponse)
        ServerInfo = New ServerInfo With {.server_hostname = lr.ServerName}
        DatabaseName = lr.DatabaseName
        _connectionString = lr.ConnectionString
    End Sub

    ''' <summary>
    ''' A database file on the Firebird server of the named host.
    ''' </summary>
    Public Sub New(server As String, dbfile As String)
        ServerInfo = New ServerInfo With {.server_hostname = server, .server_firebird = server}
        DatabaseName = IO.Path.GetFileNameWithoutExtension(dbfile)
        _databasePath = dbfile
    End Sub

    Public Function getFirebirdConnectionStringBuilder() As FbConnectionStringBuilder
        If _connectionString IsNot Nothing Then Return New FbConnectionStringBuilder(_connectionString)
        Dim cs As New FbConnectionStringBuilder
        cs.Database = _databasePath
        cs.UserID = "SYSDBA"
        cs.Password = InstallSettings.FirebirdPassword()
        cs.DataSource = If(String.IsNullOrEmpty(ServerInfo.server_firebird), "127.0.0.1", ServerInfo.server_firebird)
        cs.Port = If(ServerInfo.server_firebird_port > 0, ServerInfo.server_firebird_port, 55504)
        cs.Charset = "UTF8"
        cs.Pooling = False
        Return cs
    End Function

    Public Function newMelreDorContext() As BasicDBData
        Return New BasicDBData(getFirebirdConnectionStringBuilder().ToString)
    End Function

    Public Sub Start()
        If __CheckDatabaseVersion Then CheckDatabaseVersion()
        siLicense = LoadLicense()
        siConfig = New SmartConfig(Me)
    End Sub

    Private Sub CheckDatabaseVersion()
        Dim sync As New DataSchema.ddSync(DatabaseName, getFirebirdConnectionStringBuilder())
        Dim v As Integer
        Try
            v = sync.GetDatabaseVersion()
        Finally
            sync.CloseConnection()
        End Try
        If v <> DataSchema.dbversioning.DBversion Then
            Throw New Exception(String.Format("Database {0} is version {1}, this program needs version {2}: upgrade the database or the program", DatabaseName, v, DataSchema.dbversioning.DBversion))
        End If
    End Sub

    ''' <summary>
    ''' The server's licence file or key, else a trial; a trial counts this database's audit
    ''' numbers.
    ''' </summary>
    Private Function LoadLicense() As License
        Dim sl = ServerInfo.License
        Dim lic As License
        If sl IsNot Nothing AndAlso Not String.IsNullOrEmpty(sl.license_file) Then
            lic = License.ForLicenseFile(sl.license_file)
        ElseIf sl IsNot Nothing AndAlso Not String.IsNullOrEmpty(sl.license_key) Then
            lic = License.ForLicenseKey(sl.license_key)
        Else
            lic = New License
        End If
        If lic.IsTrialLicense Then
            lic.MaxAuditNo = newMelreDorContext().getSQLvalue(Of Long)("select gen_id(C_AUDITNO,0) FROM RDB$DATABASE")
            lic.CheckExpiry()
        End If
        Return lic
    End Function

    ''' <summary>
    ''' Read-only licences make every save a no-op.
    ''' </summary>
    Public ReadOnly Property IsDatabaseReadOnly As Boolean
        Get
            Return siLicense IsNot Nothing AndAlso siLicense.Edition = License.ProgramEdition.ReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Checks the user (employee number or code) as Employees.CheckCredentials does and makes
    ''' them the logged-in user. Without CheckPassword the password is not compared (biometric
    ''' login). With RegisterMachine this computer is marked logged in in C_COMPUTERCLIENTS.
    ''' </summary>
    Public Sub Login(usernoORempcode As String, password As String, Optional CheckPassword As Boolean = True, Optional RegisterMachine As Boolean = True)
        Dim ddx = newMelreDorContext()

        Dim empno As Integer
        If Not Integer.TryParse(usernoORempcode, empno) Then empno = -1
        Dim validate = ddx.getSQLvalues("SELECT empno FROM employees WHERE empno = @empno OR lower(empcode) = lower(@usernoempcode)", New With {.usernoempcode = usernoORempcode, .empno = empno})

        If validate.Count = 0 Then Throw New Exception("Could not find user")

        empno = CInt(validate(0)("empno"))

        Dim emp = ddx.getSQLvalues("SELECT passw, aktief, securitygroupno FROM employees WHERE empno = @empno", New With {.empno = empno})(0)

        If CheckPassword AndAlso Not Utils.PasswordMatches(CStr(emp("passw")), password) Then
            If Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.ToLowerInvariant() = "ja" Then
                Throw New Exception("パスワードが正しくありません")
            Else
                Throw New Exception("Password incorrect")
            End If
        End If

        If emp("aktief") Is Nothing OrElse Not CBool(emp("aktief")) Then Throw New Exception("User not active")

        If emp("securitygroupno") Is Nothing Then Throw New Exception("User does not have security group")

        UserLoggedInNo = empno

        If RegisterMachine Then
            ddx.runSQL("UPDATE C_COMPUTERCLIENTS SET is_loggedin = 1, loggon_time = CURRENT_TIMESTAMP WHERE machineno = @m", New With {.m = machineno})
            _machineLoggedIn = True
        End If
    End Sub

    ''' <summary>
    ''' ddx is the context to write through; Nothing opens a new one.
    ''' </summary>
    Public Sub Logout(ddx As BasicDBData)
        If _machineLoggedIn Then
            If ddx Is Nothing Then ddx = newMelreDorContext()
            ddx.runSQL("UPDATE C_COMPUTERCLIENTS SET is_loggedin = 0 WHERE machineno = @m", New With {.m = _machineno})
            _machineLoggedIn = False
        End If
        UserLoggedInNo = 0
    End Sub

    ''' <summary>
    ''' This computer's row in C_COMPUTERCLIENTS, found by its machine ID and added when missing.
    ''' </summary>
    Public ReadOnly Property machineno As Integer
        Get
            If _machineno = 0 Then
                Dim ddx = newMelreDorContext()
                Dim uid = Utils.uniqueClientMachineID()
                Dim m = ddx.getSQLvalue(Of Integer)("SELECT machineno FROM C_COMPUTERCLIENTS WHERE unique_identifier = @uid", New With {.uid = uid})
                If m = 0 Then
                    m = ddx.getSQLvalue(Of Integer)("INSERT INTO C_COMPUTERCLIENTS (computername, unique_identifier, is_loggedin) VALUES (@cn, @uid, 0) RETURNING machineno", New With {.cn = Utils.ClientMachineName(), .uid = uid})
                End If
                _machineno = m
            End If
            Return _machineno
        End Get
    End Property

    ''' <summary>
    ''' Current value of the key generator of the named table.
    ''' </summary>
    Public Function CurrentGeneratorValue(tblname As String) As Long
        Dim t = New DataSchema.ddSync().GetTableByName(tblname)
        Dim gen = If(t IsNot Nothing AndAlso t._primarykeycolumn IsNot Nothing AndAlso t._primarykeycolumn.generatorName IsNot Nothing, t._primarykeycolumn.generatorName, tblname.ToUpperInvariant & "_GEN")
        Return newMelreDorContext().getSQLvalue(Of Long)(String.Format("select gen_id({0},0) FROM RDB$DATABASE", gen))
    End Function

    ''' <summary>
    ''' Sets every table's key generator to the table's highest key.
    ''' </summary>
    Public Sub Utility_ResetGenerators()
        Dim sync As New DataSchema.ddSync(DatabaseName, getFirebirdConnectionStringBuilder())
        Try
            sync.ResetGenerators()
        Finally
            sync.CloseConnection()
        End Try
    End Sub

End Class
