' Queries gridreport_lookup records with readonly fast mode on; All runs one with no added
' criteria and returns its List.
Imports DataSchema

Namespace Queries

Public Class gridreport_lookup_qry:Inherits MelreDorQuery(Of gridreport_lookup)

    Public Sub New(ddx as MelreDorContext)
        MyBase.New(ddx)
        ' Set in the constructor, so every instance, including the one All makes, uses this mode.
        Me._readonly_fast_mode = True
    End Sub


    Public Shared Function All(ddx as MelreDorContext) As MelreDorBindingList(Of gridreport_lookup)
        Dim q = New gridreport_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class

End Namespace
