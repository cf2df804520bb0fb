' Holds the old and new list, Price10 and cost prices of one stock item and derives a percentage
' change for each pair through Utils.PercentageChange. HasChanges and getRow both read those
' derived percentages, so they are recomputed from the current old and new values on every access
' rather than stored.
Imports AppCore

Namespace Stock
Public Class PriceMovement
    public property stockno as integer
    Public Property ItemCode As String
    Public Property ItemDescription As String
    Public Property ListPriceOld As Decimal
    Public Property ListPriceNew As Decimal
    Public Property Price10Old As Decimal
    Public Property Price10New As Decimal
    Public Property CostPriceOld As Decimal
    Public Property CostPriceNew As Decimal

    Public ReadOnly Property HasChanges As Boolean
        Get
            ' The test uses the three percentages, not the raw prices. Because VB `And` does not
            ' short-circuit, all three percentages are computed on every call.
            Return Not (ListPriceChangePerc = 0 And Price10ChangePerc = 0 And CostPriceChangePerc = 0)
        End Get
    End Property

    Public ReadOnly Property ListPriceChangePerc As Decimal
        Get
            Return Utils.PercentageChange(ListPriceOld, ListPriceNew)
        End Get
    End Property

    Public ReadOnly Property Price10ChangePerc As Decimal
        Get
            Return Utils.PercentageChange(Price10Old, Price10New)
        End Get
    End Property


    Public ReadOnly Property CostPriceChangePerc As Decimal
        Get
            Return Utils.PercentageChange(CostPriceOld, CostPriceNew)
        End Get
    End Property

    ''' <summary>
    ''' Flattens the item into one report row whose keys are display column labels. Each "Change %"
    ''' entry is computed at call time. stockno is not written to the row.
    ''' </summary>
    Public Function getRow() as Dictionary(Of String, object)
        Dim d = new Dictionary(Of String, Object)
        d("Item Code") = me.ItemCode
        d("Item Description") = me.ItemDescription
        d("List Price Old") = me.ListPriceOld
        d("List Price New") = me.ListPriceNew
        d("List Price Change %") = me.ListPriceChangePerc
        d("Price10 Old") = me.Price10Old
        d("Price10 New") = me.Price10New
        d("Price10 Change %") = me.Price10ChangePerc
        d("Costprice Old") = me.CostPriceOld
        d("Costprice New") = me.CostPriceNew
        d("Costprice Change %") = me.CostPriceChangePerc
        return d
    End Function

End Class
End Namespace
