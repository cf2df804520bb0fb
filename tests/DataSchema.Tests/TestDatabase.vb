Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' A new database made by the engine on the local server, in the temp folder (which the
''' firebird user can write); deleted on Dispose.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Path As String = NewPath()
    Public ReadOnly Sync As ddSync

    Public Sub New()
        Sync = New ddSync("test", ConnectionFor(Path))
        Sync.CreateDB()
    End Sub

    Public Shared Function NewPath() As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "dstest_" & Guid.NewGuid.ToString("N") & ".fdb")
    End Function

    ''' <summary>
    ''' SYSDBA password from install.ini ([install] FirebirdPassword), as every part reads it.
    ''' </summary>
    Public Shared Function Password() As String
        Dim ini = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "sibackend", "install.ini")
        If IO.File.Exists(ini) Then
            For Each l In IO.File.ReadAllLines(ini)
                If l.Trim.StartsWith("FirebirdPassword", StringComparison.OrdinalIgnoreCase) Then Return l.Split("="c)(1).Trim
            Next
        End If
        Return "masterke"
    End Function

    Public Shared Function ConnectionFor(path As String) As FbConnectionStringBuilder
        Return New FbConnectionStringBuilder With {.DataSource = "127.0.0.1", .Port = 55504, .Database = path,
            .UserID = "SYSDBA", .Password = Password(), .Charset = "UTF8", .Pooling = False}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Sync.Cleanup()
        IO.File.Delete(Path)
    End Sub
End Class
