' Read-only query over invoice_stockcollect_lookup rows, set to fast mode once the base
' constructor has taken the context.
Namespace Queries
Public Class invoice_stockcollect_lookup_qry
    Inherits MelreDorQuery(Of invoice_stockcollect_lookup)

    Public Sub New(ddx As MelreDorContext)
        ' Call base constructor
        MyBase.New(ddx)

        ' This class is read-only only
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Joins construction and Run in one call, so callers receive the List only after the query has
    ''' run.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of invoice_stockcollect_lookup)
        Dim q As New invoice_stockcollect_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function
End Class
End Namespace
