' Queries extended stock lookup rows, switched to read-only fast mode at construction; All creates
' one, calls Run, then returns List.
Namespace Queries

	Public Class stock_lookup_extended_qry
		Inherits MelreDorQuery(Of stock_lookup_extended)

		Public Sub New(ddx As MelreDorContext)
			MyBase.New(ddx)
			_readonly_fast_mode = True
		End Sub


		Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_lookup_extended)
			Dim qry As New stock_lookup_extended_qry(ddx)
			qry.Run()
			Return qry.List
		End Function


	End Class

End Namespace
