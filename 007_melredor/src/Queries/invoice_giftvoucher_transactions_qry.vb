' Queries invoice_giftvoucher_transactions through a MelreDorContext, and the shared All helper
' builds one query, runs it and returns its List.
Namespace Queries
Public Class invoice_giftvoucher_transactions_qry
  Inherits MelreDorQuery(Of invoice_giftvoucher_transactions)

  Public Sub New(ddx As MelreDorContext)
    MyBase.New(ddx)
    ' Set after the base constructor, so every instance, including the one All builds, starts with
    ' this flag on.
    Me._readonly_fast_mode = True
  End Sub


  Public Overloads Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of invoice_giftvoucher_transactions)
    Dim q As New invoice_giftvoucher_transactions_qry(ddx)
    q.Run()
    Return q.List
  End Function

End Class
End Namespace
