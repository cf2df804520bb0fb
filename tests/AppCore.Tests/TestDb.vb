Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' A new company database made by the DataSchema engine on the local Firebird server (in the temp
''' folder, which the firebird user can write), opened through AppClass as 008 opens a file, and
''' started. Shared by the tests of one class; deleted at the end.
''' </summary>
Public Class TestDb
    Implements IDisposable

    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "actest_" & Guid.NewGuid.ToString("N") & ".fdb")
    Public ReadOnly App As AppClass

    Public Sub New()
        App = New AppClass("127.0.0.1", Path)
        Dim sync As New DataSchema.ddSync("test", App.getFirebirdConnectionStringBuilder())
        sync.CreateDB()
        sync.CloseConnection()
        App.Start()
    End Sub

    Public Function Db() As BasicDBData
        Return App.newMelreDorContext()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        FbConnection.ClearAllPools()
        IO.File.Delete(Path)
        ' The per-machine settings file of this database (CSettings).
        IO.File.Delete(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "sibackend", "settings", "smartplus_" & App.DatabaseName & ".xml"))
    End Sub
End Class
