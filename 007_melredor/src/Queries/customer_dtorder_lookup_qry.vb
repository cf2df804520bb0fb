' Reads customer_dtorder_lookup records through a MelreDorQuery with the read-only fast mode flag
' set.
Namespace Queries

    Public Class customer_dtorder_lookup_qry
        Inherits MelreDorQuery(Of customer_dtorder_lookup)

        Sub New(ddx As MelreDorContext)

            MyBase.New(ddx)

            ' Assigned after MyBase.New, so it replaces any value the base constructor set.
            _readonly_fast_mode = True

        End Sub

        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of customer_dtorder_lookup)
            Dim qry As New customer_dtorder_lookup_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class

End Namespace
