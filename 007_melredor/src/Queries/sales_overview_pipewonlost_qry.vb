' Sets up a read-only fast-mode query over sales_overview_pipewonlost rows. It first clears the
' inherited parameter collection, then adds four optional date bounds named opened_b, opened_e,
' lastconv_b and lastconv_e, even when a bound is Nothing.
Imports System
Imports ServiceStack.Text

Namespace Queries

    Public Class sales_overview_pipewonlost_qry
        Inherits MelreDorQuery(Of sales_overview_pipewonlost)

        Public Sub New(ByVal ddx As MelreDorContext, ByVal opened_b As System.Nullable(Of Date), ByVal opened_e As System.Nullable(Of Date), ByVal lastconv_b As System.Nullable(Of Date), ByVal lastconv_e As System.Nullable(Of Date))
            MyBase.New(ddx)

            Me._readonly_fast_mode = True
            Me._query_parameters.Clear()
            Me._query_parameters.Add("opened_b", opened_b)
            Me._query_parameters.Add("opened_e", opened_e)
            Me._query_parameters.Add("lastconv_b", lastconv_b)
            Me._query_parameters.Add("lastconv_e", lastconv_e)

        End Sub

    End Class

End Namespace
