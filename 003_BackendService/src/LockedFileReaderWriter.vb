Imports System.IO
Imports System.Text

Namespace Global.csharpworkarounds
    ''' <summary>
    ''' Reads and writes a whole text file while holding it locked against other writers, so two
    ''' processes never see half a file. A file held by another process throws IOException.
    ''' </summary>
    Public Class LockedFileReaderWriter
        Public Shared Function FileExists(fn As String) As Boolean
            Return File.Exists(fn)
        End Function

        Public Shared Function ReadFile(fn As String) As String
            Using fs As New FileStream(fn, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using sr As New StreamReader(fs, Encoding.UTF8)
                    Return sr.ReadToEnd
                End Using
            End Using
        End Function

        Public Shared Sub WriteFile(fn As String, content As String)
            Using fs As New FileStream(fn, FileMode.Create, FileAccess.Write, FileShare.None)
                Using sw As New StreamWriter(fs, New UTF8Encoding(False))
                    sw.Write(content)
                End Using
            End Using
        End Sub
    End Class
End Namespace
