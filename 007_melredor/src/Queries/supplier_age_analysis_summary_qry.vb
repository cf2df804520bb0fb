' Sets up a read-only fast-mode query of supplier_age_analysis_summary rows for a nullable as-of
' date.
Namespace Queries
Public Class supplier_age_analysis_summary_qry
    Inherits MelreDorQuery(Of supplier_age_analysis_summary)

    Public Sub New(ByVal ddx As MelreDorContext, ByVal asofp As Date?)
        MyBase.New(ddx)
        _readonly_fast_mode = True
        ' Clearing first leaves asofp as the only query parameter.
        _query_parameters.Clear()
        _query_parameters.Add("asofp", asofp)
    End Sub
End Class
End Namespace
