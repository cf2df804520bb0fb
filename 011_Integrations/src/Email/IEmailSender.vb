' Contract for sending MailMessage objects, with setup, connect and completion steps.
Imports System.Net.Mail
Imports melredor

Namespace Email
    Public Interface IEmailSender
        Sub Setup(ddx As MelreDorContext)
        Sub Connect()
        Sub Send(eml As MailMessage)
        Sub Done()
    End Interface
End Namespace
