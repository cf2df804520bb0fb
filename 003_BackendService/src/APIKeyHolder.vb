''' <summary>
''' Keeps API keys in memory, each mapped to a database ID and user number and expiring one hour
''' after Register. Registering a key again replaces its entry and resets the hour. IsKnown rejects
''' missing or expired keys. GetData ignores expiry and throws for unknown keys. Expired entries are
''' never removed.
''' </summary>
Public Class APIKeyHolder

	Private Data As New Dictionary(Of String, APIKeyData)

	Public Sub Register(k As String, dbid As String, userno As Integer)
		Dim d As New APIKeyData
		d.APIKey = k
		d.DatabaseID = dbid
		d.Expiry = DateTime.Now.AddHours(1)
		d.userno = userno
		Data(k) = d
	End Sub

	Public Function IsKnown(k As String) As Boolean
		Dim nfo As APIKeyData = Nothing
		If Data.TryGetValue(k, nfo) Then
			If DateTime.Now > nfo.Expiry Then
				Return False
			End If
			Return True
		Else
			Return False
		End If
	End Function

	Public Function GetData(k As String) As APIKeyData
		Return Data(k)
	End Function

	Public Class APIKeyData
		Public APIKey As String
		Public DatabaseID As String
		Public Expiry As DateTime
		Public userno As Integer
	End Class
End Class
