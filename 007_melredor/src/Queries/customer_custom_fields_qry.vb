' Query over customer_custom_fields rows: All constructs it with ddx, which sets
' _readonly_fast_mode, runs it once and returns the filled List.
Namespace Queries
Public Class customer_custom_fields_qry
    Inherits MelreDorQuery(Of customer_custom_fields)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)

        Me._readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_custom_fields)
        Dim q As New customer_custom_fields_qry(ddx)

        q.Run()

        Return q.List
    End Function

End Class
End Namespace
