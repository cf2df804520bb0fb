''' <summary>
''' JSON shape of the link feed: items with a code, a checked time and a url.
''' </summary>
Public Class Frontosa_links
	Public Class Item
		Public Property code As String
		Public Property checked As DateTime
		Public Property url As String
	End Class
	Public Property items As New List(Of Item)
End Class
