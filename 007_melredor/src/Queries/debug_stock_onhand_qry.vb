' Query wrapper for debug_stock_onhand rows: the constructor sets read-only fast mode, and All
' builds a new query, runs it and returns its list.
Imports melredor.Entity

Namespace Queries

Public Class debug_stock_onhand_qry
    Inherits MelreDorQuery(Of debug_stock_onhand)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of debug_stock_onhand)
        Dim qry As New debug_stock_onhand_qry(ddx)
        qry.Run()
        Return qry.List
    End Function

End Class

End Namespace
