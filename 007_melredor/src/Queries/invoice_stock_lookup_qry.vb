' Read-only query over invoice_stock_lookup rows, created from a context and exposed through one
' shared call.
Namespace Queries
Public Class invoice_stock_lookup_qry
    Inherits MelreDorQuery(Of invoice_stock_lookup)

    Public Sub New(ddx As MelreDorContext)
        ' Call base constructor
        MyBase.New(ddx)

        ' This class is read-only only
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' A new query is constructed and run on every call, and its List is returned only after Run
    ''' completes.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of invoice_stock_lookup)
        Dim q As New invoice_stock_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function
End Class
End Namespace
