' Loads every stock_take_detail_lookup row with no parameters; All builds the query on the given
' context, calls Run, then returns List.
Namespace Queries

    Public Class stock_take_detail_lookup_qry
        Inherits MelreDorQuery(Of stock_take_detail_lookup)

        Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            Me._readonly_fast_mode = True
        End Sub

        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of stock_take_detail_lookup)
            Dim qry As New stock_take_detail_lookup_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class

End Namespace
