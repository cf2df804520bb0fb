' Sets up the read-only fast-mode stock turnover query whose only parameters are date_from and
' date_to, either of which may be Nothing.
Namespace Queries
Public Class stock_turnover_qry
	Inherits melredor.MelreDorQuery(Of melredor.Queries.stock_turnover)

	Sub New(ByVal ddx As melredor.MelreDorContext, ByVal date_from As Date?, ByVal date_to As Date?)
		MyBase.New(ddx)
		_readonly_fast_mode = True

		_query_parameters.Clear()
		_query_parameters.Add("date_from", date_from)
		_query_parameters.Add("date_to", date_to)
	End Sub

End Class
End Namespace
