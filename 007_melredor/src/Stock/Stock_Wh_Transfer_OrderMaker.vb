' Accumulates the quantity each receiving warehouse needs per stock item, then builds warehouse
' transfer orders from those totals. AddItem fills the internal list first. Generate then reads
' that list, picks a sending warehouse for each entry from the item's warehouse levels, and groups
' lines into one order per sending and receiving warehouse pair. For a production run, unsent
' orders already made for that run are reused and extended. Every order collected is saved with
' its detail lines and returned.
Imports melredor.DD

Namespace Stock
''' <summary>
''' Collects the quantities each receiving warehouse needs per stock item, then turns them into
''' transfer orders with one order per sending and receiving warehouse.
''' </summary>
Public Class Stock_Wh_Transfer_OrderMaker

    ''' <summary>
    ''' Holds one entry per stock item and receiving warehouse pair. Generate reads this list but
    ''' never clears it, so calling Generate again processes the same entries again.
    ''' </summary>
    Private combos As List(Of Combination) = New List(Of Combination)

    Private Class Combination
        Public Property stockno As Integer
        Public Property quantity As Decimal
        Public Property receiving_warehouseno As Integer
    End Class

    Public Sub AddItem(ddx As MelreDorContext, receiving_warehouseno As Integer, stockno As Integer, quantity As Decimal)
        ' Zero quantities are dropped, so they never create an entry. Negative quantities are
        ' accepted and netted into the total.
        If quantity = 0 Then Exit Sub
        Dim item As Combination = Nothing
        For Each c As Combination In combos
            If c.stockno = stockno And c.receiving_warehouseno = receiving_warehouseno Then
                item = c
                Exit For
            End If
        Next
        ' A repeated pair adds to its existing entry. For example, adding 3 and then 2 of item 10
        ' for warehouse 5 leaves a single entry of 5.
        If item Is Nothing Then
            item = New Combination
            item.stockno = stockno
            item.receiving_warehouseno = receiving_warehouseno
            combos.Add(item)
        End If
        item.quantity += quantity
    End Sub

    Public Function Generate(ddx As MelreDorContext, description As String, Optional prodrunno As Integer? = Nothing) As List(Of Stock_Wh_Transfer_Order)

        Dim orders As New Dictionary(Of Tuple(Of Integer, Integer?), Stock_Wh_Transfer_Order)
        ' For a production run, unsent orders already made for that run are reused, keyed by
        ' sending and receiving warehouse. This extends those orders instead of creating new ones. Orders with
        ' no sending warehouse are not reused.
        If prodrunno.HasValue Then
            Dim q As New MelreDorQuery(Of Stock_Wh_Transfer_Order)(ddx)
            q.AddWhere("is_sent", False)
            q.AddWhere("prodrunno", prodrunno.Value)
            q.Run()
            For Each c As Stock_Wh_Transfer_Order In q.List
                If c.sending_warehouseno.HasValue Then
                    orders(New Tuple(Of Integer, Integer?)(c.sending_warehouseno.Value, c.receiving_warehouseno)) = c
                    ' Details are loaded so that findOrAddLine can find lines already on a reused
                    ' order.
                    c.Details.Load(ddx, False)
                End If
            Next
        End If

        For Each c As Combination In combos
            Dim order As Stock_Wh_Transfer_Order
            Dim levels As MelreDorBindingList(Of Stock_Warehouse_Level) = Stock_Warehouse_Level.GetLevels(ddx, c.stockno)

            For Each l As Stock_Warehouse_Level In levels
                ' The receiving warehouse itself and any level with nothing available are never
                ' used as the sender.
                If l.warehouseno = c.receiving_warehouseno Then Continue For
                If l.quantity_available <= 0 Then Continue For
                Dim key As New Tuple(Of Integer, Integer?)(l.warehouseno, c.receiving_warehouseno)
                If Not orders.ContainsKey(key) Then
                    order = New Stock_Wh_Transfer_Order
                    order.Init(ddx)
                    order.description = description
                    order.sending_warehouseno = l.warehouseno
                    order.receiving_warehouseno = c.receiving_warehouseno
                    order.prodrunno = prodrunno
                    orders(key) = order
                Else
                    order = orders(key)
                End If
                Dim line As Stock_Wh_Transfer_Order_Detail = order.findOrAddLine(c.stockno)
                ' On a reused order, the existing line's requested quantity is replaced rather
                ' than added to. The sent quantity is then set equal to it.
                line.quantity_requested = c.quantity
                line.quantity_sent = line.quantity_requested
                ' Only the first qualifying level, in the order GetLevels returns them, is used,
                ' and the whole quantity goes to it. For example, levels for warehouse 1 (0
                ' available) and warehouse 2 (4 available), with 5 needed at warehouse 7, give one
                ' line of 5 on the order keyed (2, 7). An entry with no qualifying level produces
                ' no line.
                Exit For
            Next
        Next

        'save them all
        For Each o As Stock_Wh_Transfer_Order In orders.Values
            ' Reused orders are saved again too, even when none of their lines changed.
            ddx.Save(o)
            o.Details.Save(ddx)
        Next

        Return New List(Of Stock_Wh_Transfer_Order)(orders.Values)

    End Function

End Class
End Namespace
