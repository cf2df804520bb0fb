' Holds the lot rows of a sales-order detail and prepares each new row with the context and
' parent. A new row's allocated quantity defaults to the part of the detail's allocation not yet
' covered by existing lots. Any change to the list reports a "lots" change on the detail.
Imports DDbase
Imports MelreDorBase
Namespace Quote
Public Class propSalesOrderDetailLots
    Inherits MelreDorDetailBindingList(Of Qu_Sales_Order_Detail, Qu_Sales_Order_Lot)

    Public Sub New(stm As Qu_Sales_Order_Detail)
        MyBase.New("salesorderdetailno", stm)
    End Sub

    Private Function TotalQtyAllocated() As Decimal
        Dim total As Decimal
        For Each qs In Me
            total += qs.quantity_allocated
        Next
        Return total
    End Function

    Private Sub propSalesOrderDetailLots_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles MyBase.AddingNew
        Dim new_obj As New Qu_Sales_Order_Lot
        new_obj.Init(_master._ddx)
        new_obj.setParent(_master)
        ' Example: a detail allocated 10 with lots of 4 and 3 gives 3; if lots already total 12,
        ' the result is clamped to 0.
        new_obj.quantity_allocated = Math.Max(0D, _master.quantity_allocated - TotalQtyAllocated())

        e.NewObject = new_obj

    End Sub


    Private Sub propSalesOrderSerials_ItemAddedOrRemoved() Handles MyBase.ItemAddedOrRemoved
        _master.PropertyHasChanged("lots")
    End Sub

    Private Sub propSalesOrderSerials_ItemChanged() Handles MyBase.ItemChanged
        _master.PropertyHasChanged("lots")
    End Sub

End Class
End Namespace
