' All creates this query for the given context, runs it and returns its List of
' customer_main_lookup rows; the constructor turns on _readonly_fast_mode first.
Namespace Queries

    Public Class customer_main_lookup_qry
        Inherits MelreDorQuery(Of customer_main_lookup)

        Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of customer_main_lookup)
            Dim qry As New customer_main_lookup_qry(ddx)
            qry.Run()
            Return qry.List
        End Function

        Sub New(ddx As MelreDorContext)
            MyBase.New(ddx)
            _readonly_fast_mode = True
        End Sub


    End Class
End Namespace
