' Collects stock quantities per receiving warehouse and stock item, then turns them into purchase
' orders grouped by each item's supplier. AddItem is called any number of times to fill the
' private combination list, and Generate is called afterwards to build and save the orders. When a
' production run number is given, Generate first reuses that run's open orders for the same
' suppliers before creating new ones.
Namespace Stock
Public Class St_OrderMaker

    ''' <summary>
    ''' Accumulated requests, one entry per distinct stockno and receiving_warehouseno pair, filled
    ''' by AddItem and read by Generate.
    ''' </summary>
    Dim combos As New List(Of Combination)

    Private Class Combination
        Public Property stockno As Integer
        Public Property quantity As Decimal
        Public Property receiving_warehouseno As Integer
    End Class

    ''' <summary>
    ''' A zero quantity is ignored. A repeated stock and warehouse pair adds to the existing entry,
    ''' so adding 3 and then 2 of stock 5 for warehouse 1 gives one entry of 5. Negative quantities
    ''' are added too.
    ''' </summary>
    Public Sub AddItem(ddx As MelreDorContext, receiving_warehouseno As Integer, stockno As Integer, quantity As Decimal)
        If quantity = 0 Then
            Exit Sub
        End If

        Dim existing As Combination = Nothing
        For Each c As Combination In combos
            If c.stockno = stockno And c.receiving_warehouseno = receiving_warehouseno Then
                existing = c
                Exit For
            End If
        Next
        If existing Is Nothing Then
            existing = New Combination
            existing.stockno = stockno
            existing.receiving_warehouseno = receiving_warehouseno
            combos.Add(existing)
        End If
        existing.quantity += quantity

    End Sub

    ''' <summary>
    ''' Orders are keyed by supplier number. Combinations for the same supplier share one order even
    ''' when their receiving warehouses differ, and that order keeps the warehouse of whichever
    ''' combination created it.
    ''' </summary>
    Public Function Generate(ddx As MelreDorContext, description As String, Optional prodrunno As Integer? = Nothing) As List(Of St_Order)

        Dim ret As New Dictionary(Of Integer, St_Order)

        ' Reuse only orders for this run that are neither ordered nor cancelled. Orders without a
        ' supplier are left out and untouched. Their details are loaded so that findOrAddLine can
        ' see their existing lines.
        If prodrunno IsNot Nothing Then
            Dim orders As New MelreDorQuery(Of St_Order)(ddx)
            orders.AddWhere("is_ordered", False)
            orders.AddWhere("is_cancelled", False)
            orders.AddWhere("prodrunno", prodrunno)
            orders.Run()

            For Each purchase As St_Order In orders.List

                If purchase.supplierno IsNot Nothing Then
                    ret(purchase.supplierno.Value) = purchase
                    purchase.Details.Load(ddx)
                End If
            Next
        End If


        For Each combo As Combination In combos

            Dim stmaster As Stmaster = ddx.Load(Of Stmaster)(combo.stockno)


            Dim purchase As St_Order
            If Not ret.ContainsKey(stmaster.supplierno) Then
                purchase = New St_Order
                purchase.Init(ddx)
                purchase.note = description
                purchase.warehouseno = combo.receiving_warehouseno
                purchase.supplierno = stmaster.supplierno
                purchase.prodrunno = prodrunno
                ret(stmaster.supplierno) = purchase
            Else
                purchase = ret(stmaster.supplierno)
            End If

            ' The line's quantity is replaced with the accumulated total rather than added to it.
            Dim line As St_Order_Detail = purchase.findOrAddLine(combo.stockno)
            line.quantity = combo.quantity
        Next

        ' Each order header is saved before its detail lines. The returned list includes reused
        ' orders as well as new ones.
        For Each purchase As St_Order In ret.Values
            ddx.Save(purchase)
            purchase.Details.Save(ddx)
        Next

        Return New List(Of St_Order)(ret.Values)

    End Function


End Class
End Namespace
