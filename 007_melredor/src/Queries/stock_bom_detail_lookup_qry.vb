' Wraps a MelreDorQuery over stock_bom_detail_lookup with _readonly_fast_mode turned on; the
' shared All runs it unfiltered and returns the resulting list.
Imports melredor.Utils

Namespace Queries
Public Class stock_bom_detail_lookup_qry
    Inherits MelreDorQuery(Of stock_bom_detail_lookup)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True

    End Sub

    Public Overloads Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_bom_detail_lookup)
        Dim q As New stock_bom_detail_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class
End Namespace
