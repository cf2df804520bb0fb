' Static lookups on the component link table, where each row ties a component item to the item it
' belongs to. IsComponentOf checks for a row with that exact pair, so the direction matters.
' ComponentOf lists the rows where the item is the component, and Components lists those where it
' is the parent.
Namespace Stock
Public Class Stmaster_Component
    Inherits DD.Stock.Stmaster_Component

    Public Shared Function IsComponentOf(ddx As MelreDorContext, component_stockno As Integer, componentof_stockno As Integer) As Boolean
        Dim nr = ddx.getSQLvalueLong("SELECT count(*) FROM Stmaster_Component WHERE component_stockno=@component_stockno AND componentof_stockno=@componentof_stockno", New With {.component_stockno = component_stockno, .componentof_stockno = componentof_stockno}).GetValueOrDefault
        Return nr > 0
    End Function

    Public Shared Function ComponentOf(ddx As MelreDorContext, stockno As Integer) As MelreDorBindingList(Of Queries.stock_component)
        Dim q = New Queries.stock_component_qry(ddx)
        q.AddWhere("COMPONENT_STOCKNO", stockno)
        q.Run()
        Return q.List
    End Function

    Public Shared Function Components(ddx As MelreDorContext, stockno As Integer) As MelreDorBindingList(Of Queries.stock_component)
        Dim q = New Queries.stock_component_qry(ddx)
        q.AddWhere("COMPONENTOF_STOCKNO", stockno)
        q.Run()
        Return q.List
    End Function

End Class
End Namespace
