' Builds the gl_sum_range_month query for a context in fast read-only mode. It replaces any
' existing parameters with exactly date_from and date_to, which the SQL reads as @date_from and
' @date_to.
Namespace Queries
''' <summary>
''' gl_sum_range_month_qry
''' </summary>
Public Class gl_sum_range_month_qry
    Inherits MelreDorQuery(Of gl_sum_range_month)
    
    Sub New (ddx As MelreDorContext, date_from As System.Nullable(Of DateTime), date_to As System.Nullable(Of DateTime)) 
    MyBase.New(ddx)
    _readonly_fast_mode = True
    _query_parameters.Clear
    _query_parameters.Add("date_from", date_from)
    _query_parameters.Add("date_to", date_to)
    End Sub

End Class
End Namespace
