' Defines a read-only query over customer_statement_sending rows. The constructor clears any
' inherited parameters and then stores the two nullable dates as the named parameters datum and
' bmdatum.
Namespace Queries
    Public Class customer_statement_sending_qry
        Inherits MelreDorQuery(Of customer_statement_sending)


        Public Sub New(ddx As MelreDorContext, ByVal datum As Nullable(Of Date), ByVal bmdatum As Nullable(Of Date))
            MyBase.New(ddx)
            Me._readonly_fast_mode = True

            Me._query_parameters.Clear()
            Me._query_parameters.Add("datum", datum)
            Me._query_parameters.Add("bmdatum", bmdatum)
        End Sub


    End Class
End Namespace
