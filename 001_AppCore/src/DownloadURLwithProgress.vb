Imports System.Net
Imports System.IO

Public Class DownloadURLwithProgress
    Public Event Progress(perc As Integer, status As String)
    Dim _url As String

    Public Sub New(url As String)
        _url = url
    End Sub

    Public Sub EnableCaching()
    End Sub

    Private Sub Report(perc As Integer, status As String)
        RaiseEvent Progress(perc, status)
    End Sub

    Private Function bytesToKilobytes(bytes As Long) As Long
        Return bytes / 1024
    End Function

    Public Function Download() As String
        'this returns string not bytes
        'start request
        Dim request As HttpWebRequest = WebRequest.Create(_url)
        request.AutomaticDecompression = DecompressionMethods.GZip
        request.Proxy = Nothing
        Dim sp = request.ServicePoint
        sp.Expect100Continue = False

        Report(0, "Requesting...")

        'response stream
        Dim response As HttpWebResponse = request.GetResponse()
        Report(0, String.Format("Size: {0}Kb", bytesToKilobytes(response.ContentLength)))
        Report(0, String.Format("Type: {0}", response.ContentType))

        Dim stream As Stream = response.GetResponseStream()

        'size response
        Dim bytes As Byte() = New Byte(4095) {}
        Dim mstream As New MemoryStream()
        Dim writeStream As New StreamWriter(mstream)
        Dim numBytesRead As Long = stream.Read(bytes, 0, bytes.Length)
        Dim perc As Integer = 0
        Dim totalrbytes As Long = 0
        Dim kilobytestoread As Long = 0
        kilobytestoread = bytesToKilobytes(response.ContentLength)

        Do While numBytesRead > 0
            totalrbytes += numBytesRead
            If kilobytestoread = 0 Then
                perc = -1
            Else
                Try
                    perc = (bytesToKilobytes(totalrbytes) / kilobytestoread) * 100
                Catch ex As Exception
                    perc = 0
                End Try
            End If
            Report(perc, String.Format("Downloading... {0}Kb of {1}Kb", bytesToKilobytes(totalrbytes), kilobytestoread))
            mstream.Write(bytes, 0, numBytesRead)
            numBytesRead = stream.Read(bytes, 0, bytes.Length)
        Loop
        stream.Close()
        response.Close()
        mstream.Seek(0, SeekOrigin.Begin)

        'convert from stream to string
        Dim rStream As New StreamReader(mstream)
        Dim body As String = rStream.ReadToEnd()
        rStream.Close()
        Report(perc, "Done")

        Return body
    End Function

    Public Sub DownloadToFile(fn As String)
        'start request
        Dim request As HttpWebRequest = WebRequest.Create(_url)
        request.AutomaticDecompression = DecompressionMethods.GZip
        request.Proxy = Nothing
        Dim sp = request.ServicePoint
        sp.Expect100Continue = False

        Report(0, "Requesting...")

        'response stream
        Dim response As HttpWebResponse = request.GetResponse()
        Report(0, "Reading...")
        Report(0, String.Format("Size: {0}Kb", bytesToKilobytes(response.ContentLength)))
        Report(0, String.Format("Type: {0}", response.ContentType))

        Dim stream As Stream = response.GetResponseStream()

        'size response
        Dim bytes As Byte() = New Byte(4095) {}
        Dim numBytesRead As Long = stream.Read(bytes, 0, bytes.Length)
        Dim perc As Integer = 0
        Dim totalrbytes As Long = 0
        Dim kilobytestoread As Long = 0
        kilobytestoread = bytesToKilobytes(response.ContentLength)

        Dim fstream As New FileStream(fn, FileMode.Create, FileAccess.ReadWrite)

        Do While numBytesRead > 0
            totalrbytes += numBytesRead
            If kilobytestoread = 0 Then
                perc = -1
            Else
                Try
                    perc = (bytesToKilobytes(totalrbytes) / kilobytestoread) * 100
                Catch ex As Exception
                    perc = 0
                End Try
            End If

            If kilobytestoread = 0 Then
                Report(perc, String.Format("{0}Kb", bytesToKilobytes(totalrbytes)))
            Else
                Report(perc, String.Format("{0}Kb of {1}Kb", bytesToKilobytes(totalrbytes), kilobytestoread))
            End If

            fstream.Write(bytes, 0, numBytesRead)
            fstream.Flush()
            numBytesRead = stream.Read(bytes, 0, bytes.Length)
        Loop
        Report(100, "Closing Request")
        stream.Close()
        response.Close()
        Report(100, "Virus Scan")
        fstream.Close()
        Report(100, "Done")

    End Sub
End Class
