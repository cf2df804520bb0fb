' Sets up a query for `gl_vat_summary` rows in read-only fast mode, clearing any earlier
' parameters and binding the optional date asofp.
Imports melredor.attributes
Namespace Queries
Public Class gl_vat_summary_qry
    Inherits melredor.MelreDorQuery (Of gl_vat_summary)
    Sub new(ByVal ddx As MelreDorContext, ByVal asofp As Nullable(Of Date))
        MyBase.New(ddx)
        _readonly_fast_mode = True
        _query_parameters.Clear()
        _query_parameters.Add("asofp", asofp)
    End Sub
End Class
End Namespace
