' Query class for si_licensesall_lookup rows. Its constructor sets the inherited
' _readonly_fast_mode flag, and All builds a query, runs it and returns its List.
Imports melredor.Attributes
Imports melredor.Utils


Namespace Queries

    Public Class si_licensesall_lookup_qry
        Inherits MelreDorQuery(Of si_licensesall_lookup)

        Public Sub New(ByVal ddx As MelreDorContext)
            MyBase.New(ddx)
            _readonly_fast_mode = True
        End Sub

        Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of si_licensesall_lookup)
            Dim q = New si_licensesall_lookup_qry(ddx)
            q.Run()
            Return q.List
        End Function

    End Class

End Namespace
