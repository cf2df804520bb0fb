' All builds a query in read-only fast mode, runs it, and returns its list of stock warehouse
' level rows.
Namespace Queries
Public Class stock_warehouse_levels_qry
	Inherits MelreDorQuery(Of stock_warehouse_levels)

	Public Sub New(ddx As MelreDorContext)
		MyBase.New(ddx)
		Me._readonly_fast_mode = True
	End Sub

	Public Shared Function All(ddx as MelreDorContext) As MelreDorBindingList(Of stock_warehouse_levels)
		Dim q As New stock_warehouse_levels_qry(ddx)
		q.Run()
		Return q.List
	End Function
End Class

End Namespace
