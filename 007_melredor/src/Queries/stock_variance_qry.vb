' Builds the parameterless stock variance query in read-only fast mode; All runs a fresh query and
' returns its List for the given context.
Namespace Queries
Public Class stock_variance_qry
	Inherits melredor.MelreDorQuery(Of melredor.Queries.stock_variance)

	Sub New(ByVal ddx As melredor.MelreDorContext)
		MyBase.New(ddx)
		_readonly_fast_mode = True
	End Sub

'optional additional methods

	Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of melredor.Queries.stock_variance)
		Dim qry As New melredor.Queries.stock_variance_qry(ddx)
		qry.Run()
		Return qry.List
	End Function

End Class
End Namespace
