Imports FirebirdSql.Data.FirebirdClient
Imports Microsoft.Extensions.Configuration
Imports Microsoft.Win32

''' <summary>
''' A database made by the DataSchema engine on the local server (port and password from
''' install.ini, as Form1 reads them), and the machine set up as the README says: an X display and
''' the install location in Mono's registry.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "drrtest_" & Guid.NewGuid.ToString("N") & ".fdb4")

    Public Sub New()
        EnsureDisplay()
        If RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32).OpenSubKey("Software\BelbeTra 3.0") Is Nothing Then
            Process.Start("bash", IO.Path.Combine(RepoRoot(), "stubs", "DatabaseRepairRebuild", "install-location.sh")).WaitForExit()
        End If
        Dim s As New DataSchema.ddSync("test", Connection(Path))
        s.CreateDB()
        s.Cleanup()
    End Sub

    Public Shared Function Connection(db As String) As FbConnectionStringBuilder
        Dim ini = New ConfigurationBuilder().AddIniFile("/usr/share/sibackend/install.ini").Build()
        Return New FbConnectionStringBuilder With {.DataSource = "127.0.0.1", .Port = CInt(ini("install:FirebirdPort")), .Database = db,
            .UserID = ini("install:FirebirdUsername"), .Password = ini("install:FirebirdPassword"), .Charset = "UTF8", .Pooling = False}
    End Function

    Public Shared Function Scalar(db As String, sql As String) As Object
        Using c As New FbConnection(Connection(db).ToString)
            c.Open()
            Using cmd = c.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' A copy the server may open; with damage, the line index of a CORE_INTRANGE data page is
    ''' overwritten by hand (validation then finds a data page error).
    ''' </summary>
    Public Function CopyOf(Optional damage As Boolean = False) As String
        Dim p = Path.Replace(".fdb4", "_" & Guid.NewGuid.ToString("N").Substring(0, 8) & ".fdb4")
        IO.File.Copy(Path, p)
        Process.Start("chown", "firebird:firebird " & p).WaitForExit()
        If damage Then
            Dim page = CLng(Scalar(p, "SELECT FIRST 1 p.rdb$page_number FROM rdb$pages p JOIN rdb$relations r ON r.rdb$relation_id = p.rdb$relation_id WHERE r.rdb$relation_name = 'CORE_INTRANGE' AND p.rdb$page_type = 4"))
            Using f = IO.File.Open(p, IO.FileMode.Open)
                Dim buf(3) As Byte
                f.Position = page * 16384 + 32
                f.Read(buf, 0, 4)
                f.Position = BitConverter.ToInt32(buf, 0) * 16384L + 24
                For i = 1 To 40
                    f.Write({&HF0, &H7F, &HFF, 0}, 0, 4)
                Next
            End Using
        End If
        Return p
    End Function

    Public Shared Function RepoRoot() As String
        Dim d = New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until IO.Directory.Exists(IO.Path.Combine(d.FullName, "stubs"))
            d = d.Parent
        Loop
        Return d.FullName
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In IO.Directory.GetFiles(IO.Path.GetTempPath(), IO.Path.GetFileNameWithoutExtension(Path) & "*")
            IO.File.Delete(f)
        Next
    End Sub
End Class

''' <summary>
''' Form1 on the test's thread (FormDriver). It gets a window handle but is not shown: Mono's shown
''' TextBox slows down with every line the log grows.
''' </summary>
Public Class RepairTool
    Inherits FormDriver(Of Form1)

    Public Sub New(Optional db As String = "")
        Control(Of TextBox)("fDB").Text = db
    End Sub

    ''' <summary>
    ''' Runs a button's handler and returns the log.
    ''' </summary>
    Public Function Click(handler As String) As String
        RunHandler(handler)
        Return Control(Of TextBox)("TextBox1").Text
    End Function
End Class
