' Builds a customer_age_analysis_month query on the given context, with _readonly_fast_mode set
' and "asofp" as its sole parameter.
Imports FirebirdSql.Data.FirebirdClient

Namespace Queries
Public Class customer_age_analysis_month_qry
    Inherits MelreDorQuery(Of customer_age_analysis_month)

    Sub New(ddx As MelreDorContext, asofp As DateTime?)
        MyBase.New(ddx)

        _readonly_fast_mode = True

        ' Clearing first leaves "asofp" as the only parameter, whatever the base constructor
        ' added; a Nothing asofp is still added.
        _query_parameters.Clear()
        _query_parameters.Add("asofp", asofp)
    End Sub

End Class
End Namespace
