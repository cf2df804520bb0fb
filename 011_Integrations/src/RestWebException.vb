Imports System.Net
Imports System.IO

''' <summary>
''' A failed web request with the status and body of the server's response read out, so callers can
''' test statuscode and show ResponseContent after the response is closed.
''' </summary>
Public Class RestWebException
    Inherits WebException

    Public Property statuscode As HttpStatusCode
    Public Property ResponseContent As String = ""

    Public Sub New(ex As WebException, msg As String)
        MyBase.New(msg & ex.Message, ex, ex.Status, ex.Response)
        Dim inner = TryCast(ex, RestWebException)
        If inner IsNot Nothing Then
            statuscode = inner.statuscode
            ResponseContent = inner.ResponseContent
            Return
        End If
        Dim hr = TryCast(ex.Response, HttpWebResponse)
        If hr IsNot Nothing Then
            statuscode = hr.StatusCode
            Try
                Using sr As New StreamReader(hr.GetResponseStream)
                    ResponseContent = sr.ReadToEnd
                End Using
            Catch rex As Exception
            End Try
        End If
    End Sub

    Public Sub New(ex As IOException)
        MyBase.New(ex.Message, ex, WebExceptionStatus.ReceiveFailure, Nothing)
    End Sub

    ''' <summary>
    ''' The message with the HTTP status and the response body, for logs and notices.
    ''' </summary>
    Public ReadOnly Property FullMessage As String
        Get
            Dim s = Message
            If Response IsNot Nothing Then s &= String.Format(" [{0} {1}]", CInt(statuscode), statuscode)
            If Not String.IsNullOrEmpty(ResponseContent) Then s &= " " & ResponseContent
            Return s
        End Get
    End Property
End Class

''' <summary>
''' WebClient with a request timeout, a per-request choice of accepting any server certificate, the
''' Basic auth headers of siWebRestClient, and HEAD/DELETE requests built with the client's headers.
''' </summary>
Public Class siWebRestClientWebClient
    Inherits WebClient

    Public Property TimeOutMS As Integer = 60000
    Public Property AllowInsecureSSL As Boolean = False

    Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
        Dim req = MyBase.GetWebRequest(address)
        req.Timeout = TimeOutMS
        Dim hreq = TryCast(req, HttpWebRequest)
        If hreq IsNot Nothing Then
            hreq.ReadWriteTimeout = TimeOutMS
            If AllowInsecureSSL Then hreq.ServerCertificateValidationCallback = Function(s, c, ch, e) True
        End If
        Return req
    End Function

    Public Sub SetBasicAuthHeader(userName As String, userPassword As String)
        Dim authInfo As String = Convert.ToBase64String(System.Text.Encoding.[Default].GetBytes(userName + ":" + userPassword))
        Headers("Authorization") = "Basic " & authInfo
        Headers("HTTP_AUTHORIZATION") = "Basic " & authInfo
        Headers("SIAuthKey") = userName
    End Sub

    Public Function HeadRequest(address As Uri) As WebRequest
        Dim req = GetWebRequest(address)
        req.Method = "HEAD"
        Return req
    End Function

    Public Function DeleteRequest(address As Uri) As WebRequest
        Dim req = GetWebRequest(address)
        req.Method = "DELETE"
        Return req
    End Function
End Class

''' <summary>
''' A reply that should be XML but does not parse; it keeps the raw reply and the URL.
''' </summary>
Public Class RestXMLResultException
    Inherits Exception

    Public ReadOnly Property ResponseContent As String
    Public ReadOnly Property URL As String

    Public Sub New(ex As Xml.XmlException, content As String, url As String)
        MyBase.New(String.Format("Invalid XML from {0}: {1}", url, ex.Message), ex)
        ResponseContent = content
        Me.URL = url
    End Sub
End Class
