Imports System.IO
Imports System.Threading
Imports BackendServiceClient
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' Starts the server in this process (web API on 55503, progress on 55501) with a fresh registry,
''' its default database folder in a temp folder, and no broadcast.
''' The outside servers named in install.ini (TelemetryUrl, LicenseServerUrl, UpdateServerUrl,
''' SmtpHost/SmtpPort, CloudBackupServerUrl; the last four are added as 55592, 55593 and 55594 when
''' missing) are loopback stand-ins started here unless one already serves that port. The registry and settings.ini of
''' the sibackend folder are restored afterwards.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    Public Const Url As String = "http://127.0.0.1:55503"
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "betest_" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Server As New Global.BackendService.Backend
    Private ReadOnly _outside As New List(Of OutsideServers.HttpServer)
    Private _smtp As OutsideServers.SmtpServer
    Public Cloud As CloudBackupServer.BackupServer
    Private ReadOnly _settingsFile As String = Path.Combine(BackendSettings.AppPath, "backend.settings")
    Private ReadOnly _iniFile As String = Path.Combine(BackendSettings.AppPath, "settings.ini")

    Public Sub New()
        Directory.CreateDirectory(Folder)
        For Each kv In {"UpdateServerUrl=http://127.0.0.1:55592", "SmtpHost=127.0.0.1", "SmtpPort=55593", "CloudBackupServerUrl=http://127.0.0.1:55594"}
            If AppCore.InstallSettings.GetValue(kv.Split("="c)(0)) Is Nothing Then File.AppendAllText(AppCore.InstallSettings.FilePath, kv & vbLf)
        Next
        Dim ports As New HashSet(Of Integer)
        For Each key In {"TelemetryUrl", "LicenseServerUrl", "UpdateServerUrl"}
            Dim port = New Uri(AppCore.InstallSettings.GetValue(key)).Port
            If Not ports.Add(port) Then Continue For
            Try
                Dim s As New OutsideServers.HttpServer(Path.Combine(Folder, "outside"), port)
                s.Start()
                _outside.Add(s)
            Catch ex As Exception
                ' Another stand-in serves this port already.
            End Try
        Next
        Try
            _smtp = New OutsideServers.SmtpServer(Path.Combine(Folder, "outside", "mail"), CInt(AppCore.InstallSettings.GetValue("SmtpPort")))
            _smtp.Start()
        Catch ex As Exception
            _smtp = Nothing
        End Try
        Cloud = New CloudBackupServer.BackupServer(New Uri(AppCore.InstallSettings.GetValue("CloudBackupServerUrl")).Port, Path.Combine(Folder, "outside", "cloud"))
        Cloud.Start()

        For Each f In {_settingsFile, _iniFile}
            If File.Exists(f) Then File.Move(f, f & ".beforetest")
        Next
        File.WriteAllText(_iniFile, "[general]" & vbLf & "server.broadcast.enabled=FALSE" & vbLf & "defaultdatabasepath=" & Folder & vbLf)
        Server.Start()
    End Sub

    Public Function Client() As BackendClient
        Return New BackendClient(BackendClient.ServerInfo(Url), Nothing)
    End Function

    ''' <summary>
    ''' A new company database made by the DataSchema engine in the temp folder.
    ''' </summary>
    Public Function NewDatabase(name As String) As ServerDatabase
        Dim db As New ServerDatabase(name, name, Path.Combine(Folder, name & ".fdb"))
        Dim sync As New DataSchema.ddSync(name, Server._backend.Settings.connectionStringBuilderForDatabase(db))
        sync.CreateDB()
        sync.CloseConnection()
        Return db
    End Function

    ''' <summary>
    ''' A new database put in the server's registry directly (the trial's one company stays free).
    ''' </summary>
    Public Function Register(name As String) As ServerDatabase
        Dim db = NewDatabase(name)
        Server._backend.Settings.ServerInfo.databases.Add(db)
        Return db
    End Function

    ''' <summary>
    ''' Starts a task and waits for its last progress report (complete or failure), or for the first
    ''' last report that isLast picks (a task the started one queued).
    ''' </summary>
    Public Shared Function RunTask(c As BackendClient, start As Func(Of String), Optional isLast As Func(Of ServerTaskProgress, Boolean) = Nothing) As ServerTaskProgress
        Dim ends As New Concurrent.ConcurrentQueue(Of ServerTaskProgress)
        AddHandler c.ServerTaskProgress, Sub(stp)
                                             If stp.complete OrElse stp.failure Then ends.Enqueue(stp)
                                         End Sub
        Thread.Sleep(500) ' the subscriber connects
        Dim id = start()
        Xunit.Assert.False(String.IsNullOrEmpty(id))
        If isLast Is Nothing Then isLast = Function(stp) stp.taskid = id
        For i = 1 To 3000 ' up to five minutes: a new company's schema alone takes more than half a minute
            Dim last = ends.FirstOrDefault(isLast)
            If last IsNot Nothing Then Return last
            Thread.Sleep(100)
        Next
        Throw New TimeoutException("The task did not end")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
        _outside.ForEach(Sub(s) s.Stop())
        If _smtp IsNot Nothing Then _smtp.Stop()
        Cloud.Stop()
        FbConnection.ClearAllPools()
        For Each f In {_settingsFile, _iniFile}
            If File.Exists(f) Then File.Delete(f)
            If File.Exists(f & ".beforetest") Then File.Move(f & ".beforetest", f)
        Next
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

<Xunit.CollectionDefinition("server")>
Public Class ServerCollection
    Implements Xunit.ICollectionFixture(Of ServerFixture)
End Class
