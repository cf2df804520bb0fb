Namespace SIOnlineServices
    ''' <summary>
    ''' Body of the SMTP proxy's send and done calls: the SMTP login, and for send the message as
    ''' base64 of its EML bytes.
    ''' </summary>
    Public Class ProxyEmailMessageV1
        Property Servername As String
        Property Port As Integer
        Property Username As String
        Property Password As String
        Property MimeMsgBase64UTF8 As String
    End Class
End Namespace
