' Queries simple stock lookup combo rows in read-only fast mode; All constructs the query, calls
' Run, then returns its List of rows.
Namespace Queries

	Public Class stock_lookup_combo_simple_qry
		Inherits MelreDorQuery(Of stock_lookup_combo_simple)

		Public Sub New(ddx As MelreDorContext)
			MyBase.New(ddx)
			_readonly_fast_mode = True
		End Sub


		Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_lookup_combo_simple)
			Dim qry As New stock_lookup_combo_simple_qry(ddx)
			qry.Run()
			Return qry.List
		End Function


	End Class

End Namespace
