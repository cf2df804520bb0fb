' Query class for stock_order_lookup rows: every instance is built with _readonly_fast_mode set,
' and the shared All runs a new query on the given context and returns its List.
Imports melredor.Attributes
Imports Newtonsoft.Json
Namespace Queries
Public Class stock_order_lookup_qry
    Inherits MelreDorQuery(Of stock_order_lookup)
    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.new(ddx)
        _readonly_fast_mode = True
    End Sub
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_order_lookup)
        Dim qry = New stock_order_lookup_qry(ddx)
        qry.Run()

        Return qry.List
    End Function


End Class
End Namespace
