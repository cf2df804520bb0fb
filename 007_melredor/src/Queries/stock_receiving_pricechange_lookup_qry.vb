' Loads every stock_receiving_pricechange_lookup row over the given context: the constructor sets
' _readonly_fast_mode after base setup, and All creates, runs and returns a new query's list.
Namespace Queries

Public Class stock_receiving_pricechange_lookup_qry
		Inherits MelreDorQuery(Of stock_receiving_pricechange_lookup)

		Public Sub New(ByVal ddx As MelreDorContext)
			MyBase.New(ddx)
			Me._readonly_fast_mode = True
		End Sub

		' Small cache fetch
		Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_receiving_pricechange_lookup)
			Dim q = New stock_receiving_pricechange_lookup_qry(ddx)
			q.Run()
			Return q.List
		End Function

	End Class

End Namespace
