' Declares two query classes, each of which loads every row of its row type. Both follow the same
' order: the constructor hands the context to the base and then sets _readonly_fast_mode True, and
' All builds a fresh query, runs it and returns its list.
Namespace Queries

Public Class stock_serialnumber_counts_qry
	Inherits MelreDorQuery(Of stock_serialnumber_counts)

	Public Sub New(ByVal ddx As MelreDorContext)
		MyBase.New(ddx)
		Me._readonly_fast_mode = True
	End Sub

	' Small cache fetch
	Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_serialnumber_counts)
		Dim q = New stock_serialnumber_counts_qry(ddx)
		q.Run()
		Return q.List
	End Function

End Class

Public Class stock_serialnumber_lookup_qry
Inherits MelreDorQuery(Of stock_serialnumber_lookup)

Public Sub New(ByVal ddx As MelreDorContext)
	MyBase.New(ddx)
	Me._readonly_fast_mode = True
End Sub

' Small cache fetch
Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_serialnumber_lookup)
	Dim q = New stock_serialnumber_lookup_qry(ddx)
	q.Run()
	Return q.List
End Function

End Class

End Namespace
