' Offers a read-only query over invoice_lookup rows: All builds one on the given context, runs it
' and returns its filled list.
Namespace Queries
  Public Class invoice_lookup_qry : Inherits MelreDorQuery(Of invoice_lookup)
    Sub New(ByVal ddx As MelreDorContext)
      MyBase.New(ddx)
      _readonly_fast_mode = True
    End Sub
  
    Public Shared Function All( ByVal ddx As MelreDorContext ) As MelreDorBindingList(Of invoice_lookup)
      Dim qry As New invoice_lookup_qry(ddx)
      qry.Run()
      Return qry.List
    End Function
  
  End Class
End Namespace
