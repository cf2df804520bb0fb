' Sends JSON card and reversal requests over HTTP or HTTPS to a payment terminal host. Each public
' method goes through Post, which builds the URL, serializes the request, sends it with WebPost,
' deserializes the reply and attaches the raw JSON to it. Host, Port and HTTPS must be set before
' the first call.
Imports System.Net
Imports AppCore

Namespace TransactionJunction
Public Class TransactionJunctionAPIClient

    Public BaseURL As String = "/tjpos/v1"

    Public Property Host As String
    Public Property Port As Integer
    Public Property MerchantID As String
    Public Property TerminalID As String
    Public Property HTTPS As Boolean

    Public Property TimeOutSeconds As Integer = 20

    Public Class WebResponse
        Public Property Content As String
        Public Property Headers As WebHeaderCollection
    End Class

    Private Function WebPost(url As String, js As String) As WebResponse
        Using webclient As New siWebRestClientWebClient
            ' The timeout is set in seconds and converted to milliseconds, so the default of 20
            ' becomes 20000.
            webclient.TimeOutMS = TimeOutSeconds * 1000
            webclient.Proxy = Nothing
            webclient.Headers("Content-Type") = "application/json"
            Dim utf8NoBOM As New System.Text.UTF8Encoding(True)
            webclient.Encoding = utf8NoBOM

            Try
                Dim jsresp As String = webclient.UploadString(New Uri(url), js)
                Return New WebResponse With {.Content = jsresp, .Headers = webclient.ResponseHeaders}
            Catch ex As WebException
                Throw New RestWebException(ex, "")
            End Try

        End Using
    End Function

    Private Function Post(Of T, TResp As ResponseBase)(urlpart As String, ob As T) As TResp
        Dim url As String
        If HTTPS Then
            url = String.Format("https://{0}:{1}{2}{3}", Host, Port, BaseURL, urlpart)
        Else
            url = String.Format("http://{0}:{1}{2}{3}", Host, Port, BaseURL, urlpart)
        End If

        Dim js As String = DataTransfer.SerializeJson(ob)
        Dim jsresp = WebPost(url, js)

        Dim resp = DataTransfer.DeSerializeJson(Of TResp)(jsresp.Content)
        ' The exact JSON sent and received is kept on the response, so callers can log or inspect
        ' it.
        resp.RawRequest = js
        resp.RawResponse = jsresp.Content
        Return resp
    End Function

    Public Function Purchase(req As CardRequest) As CardResponse
        ' The caller's request object is changed in place. Purchase, CashBack and Refund differ
        ' only in this value and all post to "/card", then call Enhance with the request.
        req.tran = TransactionTypes.Purchase
        Dim resp = Post(Of CardRequest, CardResponse)("/card", req)
        resp.Enhance(req)
        Return resp
    End Function
    Public Function CashBack(req As CardRequest) As CardResponse
        req.tran = TransactionTypes.CashBack
        Dim resp = Post(Of CardRequest, CardResponse)("/card", req)
        resp.Enhance(req)
        Return resp
    End Function
    Public Function Refund(req As CardRequest) As CardResponse
        req.tran = TransactionTypes.Refund
        Dim resp = Post(Of CardRequest, CardResponse)("/card", req)
        resp.Enhance(req)
        Return resp
    End Function
    ''' <summary>
    ''' Reversals go to "/reverse", and the response is returned without calling Enhance.
    ''' </summary>
    Public Function Reverse(req As ReverseRequest) As ReverseResponse
        Return Post(Of ReverseRequest, ReverseResponse)("/reverse", req)
    End Function

End Class
End Namespace
