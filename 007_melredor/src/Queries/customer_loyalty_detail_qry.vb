' Query wrapper for customer_loyalty_detail rows: the constructor sets the base's
' _readonly_fast_mode flag, and All builds one, calls Run, and returns its List.
Namespace Queries
    Public Class customer_loyalty_detail_qry : Inherits MelreDorQuery(Of customer_loyalty_detail)

        Public Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            Me._readonly_fast_mode = True
        End Sub

        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of customer_loyalty_detail)
            Dim qry As New customer_loyalty_detail_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

    End Class
End Namespace
