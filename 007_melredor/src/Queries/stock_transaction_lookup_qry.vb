' Loads every stock_transaction_lookup row with no parameters; All builds the query on the given
' context, calls Run, then returns List.
Namespace Queries

    Public Class stock_transaction_lookup_qry
        Inherits MelreDorQuery(Of stock_transaction_lookup)

        Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            Me._readonly_fast_mode = True
        End Sub

        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_transaction_lookup)
            Dim qry As New stock_transaction_lookup_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class

End Namespace
