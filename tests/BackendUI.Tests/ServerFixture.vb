Imports System.IO
Imports BackendService
Imports BackendServiceClient
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' The backend server in this process (web API on 55503, progress on 55501), as the server tests start
''' it: a fresh registry, its database folder in a temp folder the firebird user can write, no broadcast,
''' and the loopback stand-ins for the outside servers of install.ini. The registry and settings.ini of
''' the sibackend folder are restored afterwards.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "uitest_" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Server As New BackendService.Backend
    Private ReadOnly _outside As New List(Of OutsideServers.HttpServer)
    Private ReadOnly _settingsFile As String = Path.Combine(BackendSettings.AppPath, "backend.settings")
    Private ReadOnly _iniFile As String = Path.Combine(BackendSettings.AppPath, "settings.ini")

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Process.Start("chmod", "777 " & Folder).WaitForExit()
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
        For Each f In {_settingsFile, _iniFile}
            If File.Exists(f) Then File.Move(f, f & ".beforetest")
        Next
        File.WriteAllText(_iniFile, "[general]" & vbLf & "server.broadcast.enabled=FALSE" & vbLf & "defaultdatabasepath=" & Folder & vbLf)
        Server.Start()
    End Sub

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

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
        _outside.ForEach(Sub(s) s.Stop())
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
