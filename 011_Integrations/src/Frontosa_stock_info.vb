''' <summary>
''' JSON shape of a stock-info feed that holds brands, categories and items. Each item has a code, a
''' desc and integer bid, pid and war fields. Each brand and category pairs an integer id with a
''' name.
''' </summary>
Public Class Frontosa_stock_info
	Public Class Item
		Public Property code As String
		Public Property desc As String
		Public Property bid As Integer
		Public Property pid As Integer
		Public Property war As Integer
	End Class
	Public Class Brand
		Public Property id As Integer
		Public Property name As String
	End Class
	Public Class Category
		Public Property id As Integer
		Public Property name As String
	End Class

	Public Property version As Integer
	Public Property notice As String
	Public Property brands As New List(Of Brand)
	Public Property categories As New List(Of Category)
	Public Property items As New List(Of Item)
End Class
