Imports System.Net.Mail
Imports melredor

Namespace Email
    ''' <summary>
    ''' Sends mail through the SMTP server of the email.smtp.* settings, and turns a MailMessage into
    ''' EML bytes (MimeKit) for the online SMTP proxy.
    ''' </summary>
    Public Class EmailSender
        Implements IEmailSender

        Private server As String
        Private port As Integer
        Private username As String
        Private password As String
        Private useSSL As Boolean
        Private delayMS As Integer
        Private client As SmtpClient

        Public Sub Setup(ddx As MelreDorContext) Implements IEmailSender.Setup
            server = ddx.Config.getConfigStr("email.smtp.server", True)
            port = ddx.Config.getConfigInt("email.smtp.port")
            username = ddx.Config.getConfigStr("email.smtp.username", True)
            password = ddx.Config.getConfigStr("email.smtp.password", True)
            useSSL = ddx.Config.getConfigBool("email.smtp.use_ssl", True)
            delayMS = ddx.Config.getConfigInt("email.delay")
            If String.IsNullOrEmpty(server) Then Throw New InvalidBizException("SMTP server not set")
        End Sub

        Public Sub Connect() Implements IEmailSender.Connect
            client = New SmtpClient(server, port)
            client.EnableSsl = useSSL
            If Not String.IsNullOrEmpty(username) Then client.Credentials = New Net.NetworkCredential(username, password)
        End Sub

        Public Sub Send(eml As MailMessage) Implements IEmailSender.Send
            client.Send(eml)
            If delayMS > 0 Then Threading.Thread.Sleep(delayMS)
        End Sub

        Public Sub Done() Implements IEmailSender.Done
            If client IsNot Nothing Then client.Dispose()
            client = Nothing
        End Sub

        ''' <summary>
        ''' The message as an RFC 822 (.eml) file.
        ''' </summary>
        Public Shared Function ToEmlAsByteArray(eml As MailMessage) As Byte()
            Using ms As New IO.MemoryStream
                MimeKit.MimeMessage.CreateFromMailMessage(eml).WriteTo(ms)
                Return ms.ToArray
            End Using
        End Function
    End Class
End Namespace
