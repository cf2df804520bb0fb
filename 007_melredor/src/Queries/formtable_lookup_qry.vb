' Builds a read-only, fast-mode query over formtable_lookup rows; All runs it with no filters and
' returns the loaded list.
Namespace Queries

Public Class formtable_lookup_qry
    Inherits MelreDorQuery(Of formtable_lookup)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True

    End Sub

    Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of formtable_lookup)
        Dim q As New formtable_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function


End Class

End Namespace
