' Relays email through a remote REST proxy service. Each request carries the SMTP server, port and
' credentials given to the constructor, serialized to JSON and posted to the service. Send also
' includes the message as Base64 of its EML bytes, while Done posts only the settings to a
' separate endpoint. Errors that come with a response body are rethrown with the body's detail
' text.
Imports AppCore

Namespace SIOnlineServices

	''' <summary>
	''' Shape of the JSON error body; only detail is read.
	''' </summary>
	Public Class ProblemDetail
		Property type As String
		Property title As String
		Property status As Integer
		Property detail As String
		Property instance As String
	End Class

	Public Class SMTPProxyClient
		Private rclient As New siWebRestClient
		''' <summary>
		''' Shared, so changing it redirects every instance; paths are appended directly, so it
		''' needs a trailing slash.
		''' </summary>
		Public Shared Property APIRootURL As String = "https://onlineservices.example/"
		Private Property Servername As String
		Private Property Port As Integer
		Private Property Username As String
		Private Property Password As String

		Sub New(_servername As String, _port As Integer, _username As String, _password As String)
			Servername = _servername
			Port = _port
			Username = _username
			Password = _password
			AppCore.Utils.SetSecurityProtocolToNewest()
		End Sub

		Sub Send(eml As System.Net.Mail.MailMessage)
			Dim reqmsg As New Integrations.SIOnlineServices.ProxyEmailMessageV1
			reqmsg.Servername = Servername
			reqmsg.Port = Port
			reqmsg.Username = Username
			reqmsg.Password = Password
			reqmsg.MimeMsgBase64UTF8 = Convert.ToBase64String(Integrations.Email.EmailSender.ToEmlAsByteArray(eml))
			Dim body = AppCore.DataTransfer.SerializeJson(reqmsg, False, False, True)
			Try
				rclient.WebPostJson(APIRootURL & "api/v1/smtp/proxy/send", body)
			Catch exw As RestWebException
				If Not String.IsNullOrEmpty(exw.ResponseContent) Then
					Dim pd As ProblemDetail = AppCore.DataTransfer.DeSerializeJson(Of ProblemDetail)(exw.ResponseContent)
					Throw New Exception(pd.detail, exw)
				Else
					' With no body, a bare Throw keeps the original exception and stack trace.
					Throw
				End If
			End Try
		End Sub

		Sub Done()
			' Same fields as Send, but MimeMsgBase64UTF8 is left unset.
			Dim reqmsg As New Integrations.SIOnlineServices.ProxyEmailMessageV1
			reqmsg.Servername = Servername
			reqmsg.Port = Port
			reqmsg.Username = Username
			reqmsg.Password = Password
			Dim body = AppCore.DataTransfer.SerializeJson(reqmsg, False, False, True)
			Try
				rclient.WebPostJson(APIRootURL & "api/v1/smtp/proxy/done", body)
			Catch exw As RestWebException
				If Not String.IsNullOrEmpty(exw.ResponseContent) Then
					Dim pd = AppCore.DataTransfer.DeSerializeJson(Of ProblemDetail)(exw.ResponseContent)
					Throw New Exception(pd.detail, exw)
				Else
					Throw
				End If
			End Try
		End Sub

	End Class

End Namespace
