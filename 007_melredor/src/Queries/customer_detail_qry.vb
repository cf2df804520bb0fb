' Query over customer_detail rows: All constructs it with ddx, which sets _readonly_fast_mode,
' runs it once and returns its List.
Namespace Queries
Public Class customer_detail_qry
    Inherits MelreDorQuery(Of customer_detail)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)

        Me._readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_detail)
        Dim q As New customer_detail_qry(ddx)

        q.Run()

        Return q.List
    End Function

End Class
End Namespace
