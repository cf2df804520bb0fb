' Defines a read-only query over customer_statement_detail rows: the constructor sets fast
' read-only mode, and All builds one query, calls Run and returns its List.
Namespace Queries
    Public Class customer_statement_detail_qry
        Inherits MelreDorQuery(Of customer_statement_detail)


        Public Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            Me._readonly_fast_mode = True
        End Sub


        Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_statement_detail)
            Dim csdq As New customer_statement_detail_qry(ddx)
            csdq.Run()

            Return csdq.List
        End Function


    End Class

End Namespace
