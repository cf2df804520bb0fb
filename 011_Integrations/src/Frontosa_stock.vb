''' <summary>
''' JSON shape of the price and stock feed: a version, an optional notice, and items that carry a
''' price, an integer war field, and decimal qty and more values for each branch.
''' </summary>
Public Class Frontosa_stock
	Public Class Item
		Public Property code As String
		Public Property price As Decimal
		Public Property war As Integer
		Public Property qty_cpt As Decimal
		Public Property more_cpt As Decimal
		Public Property qty_jhb As Decimal
		Public Property more_jhb As Decimal
		Public Property qty_dbn As Decimal
		Public Property more_dbn As Decimal
		Public Property qty_els As Decimal
		Public Property more_els As Decimal
	End Class

	Public Property version As Integer
	Public Property notice As String
	Public Property items As New List(Of Item)
End Class
