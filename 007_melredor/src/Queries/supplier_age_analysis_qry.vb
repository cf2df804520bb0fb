Namespace Queries

''' <summary>
''' Supplier age analysis as of a date; the date reaches the SQL as @asofp.
''' </summary>
Public Class supplier_age_analysis_qry
    Inherits MelreDorQuery(Of supplier_age_analysis)

    Public Sub New(ByVal ddx As MelreDorContext, ByVal asof As Date)
        MyBase.New(ddx)
        _readonly_fast_mode = True
        _query_parameters.Clear()
        _query_parameters.Add("asofp", asof)
    End Sub

End Class

End Namespace
