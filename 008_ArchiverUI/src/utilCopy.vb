Namespace Global.csharpworkarounds

    ''' <summary>
    ''' Copies a file in blocks and reports the bytes copied so far after each block.
    ''' </summary>
    Public Class utilCopy
        Public Event FileCopyProgress(total As Long, transferred As Long)

        ''' <summary>
        ''' The target must not exist yet (an IOException otherwise), so an earlier archive is
        ''' never overwritten. On Linux the copy gets the owner and mode of the source, so the
        ''' database server can open it as it opens the source.
        ''' </summary>
        Public Sub XCopy(source As String, target As String)
            Dim buffer(1024 * 1024 - 1) As Byte
            Using src As New IO.FileStream(source, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite),
                  dst As New IO.FileStream(target, IO.FileMode.CreateNew, IO.FileAccess.Write)
                Dim total = src.Length
                Dim transferred As Long = 0
                RaiseEvent FileCopyProgress(total, transferred)
                Do
                    Dim n = src.Read(buffer, 0, buffer.Length)
                    If n = 0 Then Exit Do
                    dst.Write(buffer, 0, n)
                    transferred += n
                    RaiseEvent FileCopyProgress(total, transferred)
                Loop
            End Using
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start("chown", $"--reference=""{source}"" ""{target}""").WaitForExit()
                Process.Start("chmod", $"--reference=""{source}"" ""{target}""").WaitForExit()
            End If
        End Sub
    End Class

End Namespace
