Imports System.Net
Imports melredor

' The SMS gateways SMSSender.Create names. Each reads its credentials from the "sms.<provider>.*"
' settings in VerifySettings and sends through the gateway's HTTP API at its BaseURL (a Shared
' property, so it can be pointed elsewhere, as brisaVexClient.SILINKURL is).

''' <summary>
''' Clickatell HTTP API: GET http/sendmsg with user, password and api_id; answers "ID: ..." or "ERR: ...".
''' </summary>
Public Class SMS_Clickatell
    Inherits SMSSender
    Public Shared Property BaseURL As String = "https://api.clickatell.com"
    Private username, password, api_id As String

    Public Overrides Sub VerifySettings(ddx As MelreDorContext)
        username = ddx.Config.getConfigStr("sms.clickatell.username", True)
        password = ddx.Config.getConfigStr("sms.clickatell.password", True)
        api_id = ddx.Config.getConfigStr("sms.clickatell.http_api_id", True)
        If String.IsNullOrEmpty(username) Or String.IsNullOrEmpty(password) Or String.IsNullOrEmpty(api_id) Then
            Throw New InvalidBizException("Clickatell username, password and API ID required")
        End If
    End Sub

    Private Function Call_(cmd As String, Optional extra As String = "") As String
        Using wc As New siWebRestClientWebClient
            Dim r = wc.DownloadString(String.Format("{0}/http/{1}?user={2}&password={3}&api_id={4}{5}", BaseURL, cmd,
                Uri.EscapeDataString(username), Uri.EscapeDataString(password), Uri.EscapeDataString(api_id), extra))
            If r.StartsWith("ERR") Then Throw New InvalidBizException("Clickatell " & r.Trim)
            Return r
        End Using
    End Function

    Public Overrides Sub SendSMS(msg As String, number As String)
        Call_("sendmsg", "&to=" & Uri.EscapeDataString(number) & "&text=" & Uri.EscapeDataString(msg))
    End Sub

    Public Overrides Function Check() As Boolean
        Call_("auth")
        Return True
    End Function

    Public Overrides Function GetBalance() As Decimal
        ' "Credit: 12.5"
        Return Decimal.Parse(Call_("getbalance").Split(":"c)(1).Trim, Globalization.CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>
''' Clickatell platform API: POST messages with the API key as Authorization header.
''' </summary>
Public Class SMS_Clickatell2
    Inherits SMSSender
    Public Shared Property BaseURL As String = "https://platform.clickatell.com"
    Private api_key As String

    Public Overrides Sub VerifySettings(ddx As MelreDorContext)
        api_key = ddx.Config.getConfigStr("sms.clickatell2.api_key", True)
        If String.IsNullOrEmpty(api_key) Then Throw New InvalidBizException("Clickatell API Key required")
    End Sub

    Private Class SendRequest
        Public Property content As String
        Public Property [to] As List(Of String)
    End Class
    Private Class SendResponse
        Public Property messages As List(Of MessageResult)
        Public Property [error] As String
    End Class
    Private Class MessageResult
        Public Property accepted As Boolean
        Public Property [error] As String
    End Class

    Public Overrides Sub SendSMS(msg As String, number As String)
        Using wc As New siWebRestClientWebClient
            wc.Headers("Authorization") = api_key
            wc.Headers("Content-Type") = "application/json"
            Dim body = AppCore.DataTransfer.SerializeJson(New SendRequest With {.content = msg, .to = New List(Of String) From {number}}, False, False, False)
            Dim r = AppCore.DataTransfer.DeSerializeJson(Of SendResponse)(wc.UploadString(BaseURL & "/messages", "POST", body))
            If Not String.IsNullOrEmpty(r.error) Then Throw New InvalidBizException("Clickatell " & r.error)
            For Each m In r.messages
                If Not m.accepted Then Throw New InvalidBizException("Clickatell " & m.error)
            Next
        End Using
    End Sub
End Class

''' <summary>
''' SMSPortal (also sold as BundleSMS) REST API: Basic auth, POST v1/bulkmessages, GET v1/balance.
''' </summary>
Public Class SMS_smsportal
    Inherits SMSSender
    Public Shared Property BaseURL As String = "https://rest.smsportal.com"
    Private username, password As String

    Public Overrides Sub VerifySettings(ddx As MelreDorContext)
        username = ddx.Config.getConfigStr("sms.smsportal.username", True)
        password = ddx.Config.getConfigStr("sms.smsportal.password", True)
        If String.IsNullOrEmpty(username) Or String.IsNullOrEmpty(password) Then Throw New InvalidBizException("SMSPortal username and password required")
    End Sub

    Private Function Client() As siWebRestClientWebClient
        Dim wc As New siWebRestClientWebClient
        wc.Headers("Authorization") = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(username & ":" & password))
        wc.Headers("Content-Type") = "application/json"
        Return wc
    End Function

    Private Class Message
        Public Property content As String
        Public Property destination As String
    End Class
    Private Class BulkRequest
        Public Property messages As List(Of Message)
    End Class
    Private Class BalanceResponse
        Public Property balance As Decimal
    End Class

    Public Overrides Sub SendSMS(msg As String, number As String)
        Using wc = Client()
            Dim body = AppCore.DataTransfer.SerializeJson(New BulkRequest With {.messages = New List(Of Message) From {New Message With {.content = msg, .destination = number}}}, False, False, False)
            wc.UploadString(BaseURL & "/v1/bulkmessages", "POST", body)
        End Using
    End Sub

    Public Overrides Function GetBalance() As Decimal
        Using wc = Client()
            Return AppCore.DataTransfer.DeSerializeJson(Of BalanceResponse)(wc.DownloadString(BaseURL & "/v1/balance")).balance
        End Using
    End Function
End Class

''' <summary>
''' bulksms.com JSON REST API: Basic auth, POST v1/messages, GET v1/profile for the credit balance.
''' </summary>
Public Class SMS_bulksmscom
    Inherits SMSSender
    Public Shared Property BaseURL As String = "https://api.bulksms.com"
    Private username, password As String

    Public Overrides Sub VerifySettings(ddx As MelreDorContext)
        username = ddx.Config.getConfigStr("sms.bulksmscom.username", True)
        password = ddx.Config.getConfigStr("sms.bulksmscom.password", True)
        If String.IsNullOrEmpty(username) Or String.IsNullOrEmpty(password) Then Throw New InvalidBizException("bulksms.com username and password required")
    End Sub

    Private Function Client() As siWebRestClientWebClient
        Dim wc As New siWebRestClientWebClient
        wc.Headers("Authorization") = "Basic " & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(username & ":" & password))
        wc.Headers("Content-Type") = "application/json"
        Return wc
    End Function

    Private Class Message
        Public Property [to] As String
        Public Property body As String
    End Class
    Private Class Profile
        Public Property credits As Credits
    End Class
    Private Class Credits
        Public Property balance As Decimal
    End Class

    Public Overrides Sub SendSMS(msg As String, number As String)
        Using wc = Client()
            Dim body = AppCore.DataTransfer.SerializeJson(New List(Of Message) From {New Message With {.to = number, .body = msg}}, False, False, False)
            wc.UploadString(BaseURL & "/v1/messages", "POST", body)
        End Using
    End Sub

    Public Overrides Function GetBalance() As Decimal
        Using wc = Client()
            Return AppCore.DataTransfer.DeSerializeJson(Of Profile)(wc.DownloadString(BaseURL & "/v1/profile")).credits.balance
        End Using
    End Function
End Class

''' <summary>
''' FoneWorx HTTP interface: a form POST of username, password, number and message to sendsms; the
''' reply is "OK ..." or an error text.
''' </summary>
Public Class SMS_foneworx
    Inherits SMSSender
    Public Shared Property BaseURL As String = "https://www.foneworx.co.za/api"
    Private username, password As String

    Public Overrides Sub VerifySettings(ddx As MelreDorContext)
        username = ddx.Config.getConfigStr("sms.foneworx.username", True)
        password = ddx.Config.getConfigStr("sms.foneworx.password", True)
        If String.IsNullOrEmpty(username) Or String.IsNullOrEmpty(password) Then Throw New InvalidBizException("FoneWorx username and password required")
    End Sub

    Public Overrides Sub SendSMS(msg As String, number As String)
        Using wc As New siWebRestClientWebClient
            Dim form As New Specialized.NameValueCollection From {{"username", username}, {"password", password}, {"number", number}, {"message", msg}}
            Dim r = Text.Encoding.UTF8.GetString(wc.UploadValues(BaseURL & "/sendsms", "POST", form))
            If Not r.StartsWith("OK") Then Throw New InvalidBizException("FoneWorx " & r.Trim)
        End Using
    End Sub
End Class
