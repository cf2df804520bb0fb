' Read-only query over invoice_stockcollect_detail_lookup rows, whose shared All call builds, runs
' and returns it in one step.
Namespace Queries
Public Class invoice_stockcollect_detail_lookup_qry
    Inherits MelreDorQuery(Of invoice_stockcollect_detail_lookup)

    Public Sub New(ddx As MelreDorContext)
        ' Call base constructor
        MyBase.New(ddx)

        ' This class is read-only only
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Run comes before reading List, and each call works on its own new query bound to the given
    ''' context.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of invoice_stockcollect_detail_lookup)
        Dim q As New invoice_stockcollect_detail_lookup_qry(ddx)
        q.Run()
        Return q.List
    End Function
End Class
End Namespace
