' All builds this query on a context, runs it in the read-only fast mode the constructor sets, and
' returns the resulting customer_transaction_lookup list.
Namespace Queries

  Public Class customer_transaction_lookup_qry
    Inherits MelreDorQuery(Of customer_transaction_lookup)

    Public Sub New(ddx As MelreDorContext)
      MyBase.New(ddx)

      _readonly_fast_mode = True

    End Sub

    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of customer_transaction_lookup)
      Dim q As New customer_transaction_lookup_qry(ddx)

      q.Run()

      Return q.List
    End Function

  End Class
End Namespace
