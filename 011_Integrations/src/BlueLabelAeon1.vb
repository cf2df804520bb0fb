Imports System.Net.Sockets
Imports System.Xml.Linq

''' <summary>
''' Transport of the BlueLabel Aeon services: XML requests over a TCP connection to
''' IPAddress:IPPort. A request is written as one UTF-8 XML document and the reply is read until it
''' forms a whole XML document.
''' </summary>
Public MustInherit Class BlueLabelAeon1
    Public Property IPAddress As String
    Public Property IPPort As Integer
    Public Property DeviceID As String
    Public Property DeviceSerial As String
    Public Property UserPin As String
    Public Property SIReference As String
    Public Property SessionId As String
    Public Property TimeOutMS As Integer = 60000

    Private client As TcpClient

    Public Sub Connect()
        Disconnect()
        client = New TcpClient()
        client.ReceiveTimeout = TimeOutMS
        client.SendTimeout = TimeOutMS
        client.Connect(IPAddress, IPPort)
    End Sub

    Public Sub Disconnect()
        If client IsNot Nothing Then client.Close()
        client = Nothing
    End Sub

    ''' <summary>
    ''' Sends the request and returns the reply's root element; connects first when not connected.
    ''' </summary>
    Public Function PerformCommunication(request As XElement) As XElement
        If client Is Nothing OrElse Not client.Connected Then Connect()
        Dim stream = client.GetStream()
        Dim bytes = System.Text.Encoding.UTF8.GetBytes(request.ToString(SaveOptions.DisableFormatting))
        stream.Write(bytes, 0, bytes.Length)
        stream.Flush()

        Dim received As New IO.MemoryStream
        Dim buffer(4095) As Byte
        Do
            Dim n = stream.Read(buffer, 0, buffer.Length)
            If n = 0 Then Throw New IO.IOException("Connection closed before a complete reply")
            received.Write(buffer, 0, n)
            Try
                Return XElement.Parse(System.Text.Encoding.UTF8.GetString(received.ToArray()))
            Catch ex As Xml.XmlException
                ' incomplete so far: read on
            End Try
        Loop
    End Function
End Class
