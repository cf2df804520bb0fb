' Configures a read-only fast-mode query over gl_sum_range_branch, passing the date range and
' branch number to the MelreDorQuery base as named parameters.
Option Explicit On

Namespace Queries
Public Class gl_sum_range_branch_qry
    Inherits MelreDorQuery(Of gl_sum_range_branch)

    Sub New(ByVal ddx As MelreDorContext, ByVal date_from As System.Nullable(Of System.DateTime), ByVal date_to As System.Nullable(Of System.DateTime), ByVal branchno As System.Nullable(Of Integer))

        MyBase.New(ddx)
        _readonly_fast_mode = True

        ' Clearing first leaves only these three entries; Nothing values are still added under
        ' their names.
        _query_parameters.Clear()
        _query_parameters.Add("date_from", date_from)
        _query_parameters.Add("date_to", date_to)
        _query_parameters.Add("branchno", branchno)
    End Sub
End Class
End Namespace
