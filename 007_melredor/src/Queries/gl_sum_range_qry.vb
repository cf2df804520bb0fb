' Configures a read-only fast-mode query over gl_sum_range rows, taking two optional bounds,
' date_from and date_to, as named parameters.
Namespace Queries
Public Class gl_sum_range_qry
   Inherits MelreDorQuery(Of gl_sum_range)
    ' /**
    '  * Query for brutto totals with possible range in date.
    '  */

   Public Sub New(ByVal ddx As MelreDorContext, ByVal date_from As Date?, ByVal date_to As Date?)
      MyBase.new(ddx)
      Me._readonly_fast_mode = True
      ' Clearing first drops any parameters the base constructor set, and either date may be
      ' Nothing.
      Me._query_parameters.Clear()
      Me._query_parameters.Add("date_from", date_from)
      Me._query_parameters.Add("date_to", date_to)
   End Sub
End Class
End Namespace
