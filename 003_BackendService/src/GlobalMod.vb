Imports System.Net.Mail

''' <summary>
''' Helpers shared by the server's classes.
''' </summary>
Public Module GlobalMod

    ''' <summary>
    ''' Encrypts the settings file text (AES, as AppCore does for licence files).
    ''' </summary>
    Public Function EncryptString(s As String) As String
        Return AppCore.LicenseV2.AESEncryptString(s)
    End Function

    Public Function DecryptString(s As String) As String
        Return AppCore.LicenseV2.AESDecryptString(s)
    End Function

    ''' <summary>
    ''' Sends a plain text mail through the SMTP server SmtpHost:SmtpPort of install.ini (default
    ''' localhost:25); "to" may hold several addresses separated by commas.
    ''' </summary>
    Public Sub SendEmail(subject As String, body As String, [to] As String)
        Dim host = If(AppCore.InstallSettings.GetValue("SmtpHost"), "localhost")
        Dim port = CInt(If(AppCore.InstallSettings.GetValue("SmtpPort"), "25"))
        Using msg As New MailMessage(If(AppCore.InstallSettings.GetValue("SmtpFrom"), "sibackend@localhost"), [to], subject, body)
            Using smtp As New SmtpClient(host, port)
                smtp.Send(msg)
            End Using
        End Using
    End Sub

    Public Sub LogException(ex As Exception, Optional msg As String = "")
        log4net.LogManager.GetLogger("root").Error(msg, ex)
    End Sub
End Module
