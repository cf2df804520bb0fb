Imports System.IO
Imports System.Net
Imports System.Threading

Namespace Bn.Classes
    ''' <summary>
    ''' Downloads a list of files over HTTP into LocalDirectory on a background thread, one after the
    ''' other, reporting the bytes done against the total of all files.
    ''' </summary>
    Public Class FileDownloader
        Public Class FileInfo
            Public ReadOnly Property Path As String

            Public Sub New(url As String)
                Path = url
            End Sub

            Public ReadOnly Property Name As String
                Get
                    Return IO.Path.GetFileName(New Uri(Path).LocalPath)
                End Get
            End Property
        End Class

        Public Event CalculatingFileSize(sender As Object, fileNumber As Integer)
        Public Event ProgressChanged(sender As Object, e As EventArgs)
        Public Event Completed(sender As Object, e As EventArgs)

        Public Property Files As New List(Of FileInfo)
        Public Property LocalDirectory As String
        Public Property DeleteCompletedFilesAfterCancel As Boolean

        Private ReadOnly _calculateSizes As Boolean
        Private _thread As Thread
        Private _stop As Boolean
        Private _started As Date

        ''' <summary>
        ''' With calculateSizes the sizes of all files are asked for first, so TotalSize is known
        ''' from the start; otherwise it grows as each download begins.
        ''' </summary>
        Public Sub New(calculateSizes As Boolean)
            _calculateSizes = calculateSizes
        End Sub

        Public ReadOnly Property IsBusy As Boolean
            Get
                Return _thread IsNot Nothing AndAlso _thread.IsAlive
            End Get
        End Property

        Public ReadOnly Property TotalProgress As Long
        Public ReadOnly Property TotalSize As Long

        ''' <summary>
        ''' Bytes per second since Start.
        ''' </summary>
        Public ReadOnly Property DownloadSpeed As Long
            Get
                Dim secs = (Date.Now - _started).TotalSeconds
                If secs <= 0 Then Return 0
                Return CLng(TotalProgress / secs)
            End Get
        End Property

        Public Function Percentage(decimals As Integer) As Double
            If TotalSize = 0 Then Return 0
            Return Math.Round(TotalProgress / TotalSize * 100, decimals)
        End Function

        ''' <summary>
        ''' 1536 with 2 decimals gives "1.50 KiB".
        ''' </summary>
        Public Shared Function FormatSizeBinary(size As Long, decimals As Integer) As String
            Dim units = {"B", "KiB", "MiB", "GiB", "TiB"}
            Dim d As Double = size
            Dim i = 0
            While d >= 1024 AndAlso i < units.Length - 1
                d /= 1024
                i += 1
            End While
            Return String.Format("{0} {1}", Math.Round(d, decimals).ToString("F" & decimals), units(i))
        End Function

        Public Sub Start()
            _stop = False
            _TotalProgress = 0
            _TotalSize = 0
            _started = Date.Now
            _thread = New Thread(AddressOf Download)
            _thread.IsBackground = True
            _thread.Start()
        End Sub

        Public Sub [Stop]()
            _stop = True
        End Sub

        Private Sub Download()
            Dim done As New List(Of String)
            Try
                If _calculateSizes Then
                    For i = 0 To Files.Count - 1
                        RaiseEvent CalculatingFileSize(Me, i + 1)
                        Dim req = WebRequest.Create(Files(i).Path)
                        req.Method = "HEAD"
                        Using rsp = req.GetResponse()
                            _TotalSize += Math.Max(0, rsp.ContentLength)
                        End Using
                    Next
                End If
                Dim buffer(65535) As Byte
                For Each f In Files
                    Dim target = Path.Combine(LocalDirectory, f.Name)
                    Using rsp = WebRequest.Create(f.Path).GetResponse()
                        If Not _calculateSizes Then _TotalSize += Math.Max(0, rsp.ContentLength)
                        Using input = rsp.GetResponseStream(), output = File.Create(target)
                            Dim n = input.Read(buffer, 0, buffer.Length)
                            While n > 0 AndAlso Not _stop
                                output.Write(buffer, 0, n)
                                _TotalProgress += n
                                RaiseEvent ProgressChanged(Me, EventArgs.Empty)
                                n = input.Read(buffer, 0, buffer.Length)
                            End While
                        End Using
                    End Using
                    If _stop Then
                        File.Delete(target)
                        Exit For
                    End If
                    done.Add(target)
                Next
                If _stop Then
                    If DeleteCompletedFilesAfterCancel Then done.ForEach(Sub(fn) File.Delete(fn))
                Else
                    RaiseEvent Completed(Me, EventArgs.Empty)
                End If
            Catch ex As Exception
                LogException(ex, "Download failed")
            End Try
        End Sub
    End Class
End Namespace
