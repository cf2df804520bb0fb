' Loads project_docs_lookup rows: All builds the query in read-only fast mode, sets no criteria,
' runs it and returns its bound list.
Namespace Queries

Public Class project_docs_lookup_qry
    Inherits MelreDorQuery(Of project_docs_lookup)

    Public Sub New(ddx As melredor.MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ddx As melredor.MelreDorContext) As melredor.MelreDorBindingList(Of project_docs_lookup)
        Dim q As New project_docs_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class

End Namespace
