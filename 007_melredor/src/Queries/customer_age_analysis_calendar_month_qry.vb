' Sets up a fast read-only query that holds one parameter, asofp, bound to the given nullable date
' after the existing parameters are cleared.
Namespace Queries

''' <summary>
''' age analysis of customers.
''' </summary>
Public Class customer_age_analysis_calendar_month_qry

  Inherits MelreDorQuery(Of customer_age_analysis_calendar_month)


  Public Sub New(ByVal ddx As MelreDorContext, asofp As DateTime?)
    MyBase.New(ddx)

    Me._readonly_fast_mode = True

    Me._query_parameters.Clear()
    Me._query_parameters.Add("asofp", asofp)


  End Sub


End Class
End Namespace
