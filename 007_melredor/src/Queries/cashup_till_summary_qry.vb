' Query over cashup_till_summary rows whose constructor replaces any existing query parameters
' with a single asofp value, which may be Nothing.
Namespace Queries
Public Class cashup_till_summary_qry
    Inherits MelreDorQuery(Of cashup_till_summary)

    Public Sub New(ddx As MelreDorContext, asofp As Date?)
        MyBase.New(ddx)
        _readonly_fast_mode = True
        _query_parameters.Clear()
        _query_parameters.Add(        "asofp", asofp        )
    End Sub

End Class
End Namespace
