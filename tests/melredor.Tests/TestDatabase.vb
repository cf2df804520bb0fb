Imports DataSchema
Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' A new database made by the DataSchema engine on the local server, in the temp folder (which
''' the firebird user can write), with a melredor context on it; deleted on Dispose.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "mdtest_" & Guid.NewGuid.ToString("N") & ".fdb")
    Private ReadOnly _cs As FbConnectionStringBuilder

    Public Sub New()
        _cs = New FbConnectionStringBuilder With {.DataSource = "127.0.0.1", .Port = 55504, .Database = Path,
            .UserID = "SYSDBA", .Password = Password(), .Charset = "UTF8", .Pooling = False}
        Dim sync As New ddSync("test", _cs)
        sync.CreateDB()
        sync.Cleanup()
    End Sub

    ''' <summary>
    ''' A fresh context on the test database.
    ''' </summary>
    Public Function NewContext() As MelreDorContext
        Return New MelreDorContext(Nothing, _cs.ToString)
    End Function

    ''' <summary>
    ''' SYSDBA password from install.ini ([install] FirebirdPassword), as every part reads it.
    ''' </summary>
    Private Shared Function Password() As String
        Dim ini = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "sibackend", "install.ini")
        If IO.File.Exists(ini) Then
            For Each l In IO.File.ReadAllLines(ini)
                If l.Trim.StartsWith("FirebirdPassword", StringComparison.OrdinalIgnoreCase) Then Return l.Split("="c)(1).Trim
            Next
        End If
        Return "masterke"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        FbConnection.ClearAllPools()
        IO.File.Delete(Path)
    End Sub
End Class
