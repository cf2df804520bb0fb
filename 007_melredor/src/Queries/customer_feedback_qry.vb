' Reads customer_feedback records: All builds the query on a context with the read-only fast mode
' flag set, runs it, then returns its List.
Namespace Queries

    Public Class customer_feedback_qry
        Inherits MelreDorQuery(Of customer_feedback)

        Sub New(ddx As MelreDorContext)

            MyBase.New(ddx)

            _readonly_fast_mode = True

        End Sub

        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of customer_feedback)
            Dim qry As New customer_feedback_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class

End Namespace
