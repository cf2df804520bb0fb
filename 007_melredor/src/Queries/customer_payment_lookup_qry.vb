' Queries customer_payment_lookup rows, with a helper that runs the query and returns its list.
Namespace Queries
Public Class customer_payment_lookup_qry
    Inherits MelreDorQuery(Of customer_payment_lookup)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)

        ' Set on every instance before any Run.
        _readonly_fast_mode = True

    End Sub

    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of customer_payment_lookup)
        Dim Qry As New customer_payment_lookup_qry(ddx)
        Qry.Run()
        Return Qry.List
    End Function

End Class
End Namespace
