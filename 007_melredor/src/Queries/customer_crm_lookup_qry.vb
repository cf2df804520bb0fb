' Query over customer_crm_lookup rows: All constructs it with ddx, which sets _readonly_fast_mode,
' runs it once and returns its List.
Namespace Queries
Public Class customer_crm_lookup_qry
    Inherits MelreDorQuery(Of customer_crm_lookup)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)

        Me._readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_crm_lookup)
        Dim q As New customer_crm_lookup_qry(ddx)

        q.Run()

        Return q.List
    End Function

End Class
End Namespace
