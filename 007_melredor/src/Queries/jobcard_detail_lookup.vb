' Adds a read-only gross profit margin percentage to jobcard_detail_lookup, computed from
' linetotal_exc, costprice and quantity.
Imports AppCore

Namespace Queries


Partial Public Class jobcard_detail_lookup
    Inherits melredor.DDBaseGeneric(Of jobcard_detail_lookup)

    Public ReadOnly Property GrossProfitMargin As Decimal
        Get
            ' Returns 0 here, which avoids dividing by zero below.
            If Me.linetotal_exc = 0 Then Return 0
            Dim profit = Me.linetotal_exc - Utils.SmartRound(Me.costprice * Me.quantity, 2)
            ' For example, linetotal_exc 200 and cost 150 give 25.00.
            GrossProfitMargin = Utils.SmartRound(profit / Me.linetotal_exc * 100, 2)
        End Get
    End Property
End Class
End Namespace
