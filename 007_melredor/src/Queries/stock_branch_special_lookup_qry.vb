' Wraps a MelreDorQuery over stock_branch_special_lookup with _readonly_fast_mode turned on; the
' shared All runs it unfiltered and returns the resulting list.
Imports melredor.Utils

Namespace Queries
Public Class stock_branch_special_lookup_qry
    Inherits MelreDorQuery(Of stock_branch_special_lookup)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True

    End Sub

    Public Overloads Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_branch_special_lookup)
        Dim q As New stock_branch_special_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class
End Namespace
