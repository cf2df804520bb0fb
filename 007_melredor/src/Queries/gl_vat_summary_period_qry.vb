' Sets up a read-only query over gl_vat_summary_period, passing its two nullable integer arguments
' to the base query as named parameters.
Namespace Queries
Public Class gl_vat_summary_period_qry
    Inherits MelreDorQuery(of gl_vat_summary_period)
    
    Public Sub New(ddx As MelreDorContext, fperod As Integer? ,tperod As Integer?)
        MyBase.New(ddx)
        _readonly_fast_mode = true
        ' Clearing first leaves exactly fperod and tperod as parameters, whatever the base
        ' constructor added; a Nothing argument is still added.
        _query_parameters.Clear()
        _query_parameters.Add("fperod", fperod)
                _query_parameters.Add("tperod", tperod)
    End Sub
    
End Class
End Namespace
