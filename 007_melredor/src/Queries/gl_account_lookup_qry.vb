' Query wrapper for gl_account_lookup rows. All creates one, runs it and returns its list.
Namespace Queries

Public Class gl_account_lookup_qry
Inherits MelreDorQuery(Of gl_account_lookup)

    Public Sub New(ddx as MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
        End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of gl_account_lookup)
        Dim q As New gl_account_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function

End Class

End Namespace
