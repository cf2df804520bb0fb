''' <summary>
''' Contact shapes for a helpdesk API: the update type carries only address, name and phone, and the
''' full contact adds id and email.
''' </summary>
Public Class FreskdeskContactUpdate
	Public Property address As String
	Public Property name As String
	Public Property phone As String
End Class
Public Class FreskdeskContact
	Public Property id As Long
	Public Property email As String
	Public Property address As String
	Public Property name As String
	Public Property phone As String
End Class
