' Bundles linetotal_exc, cost price, VAT amount and a list of description lines.
Namespace Invoice
Class _SalesAndCost
    Public linetotal_exc As Decimal
    Public costprice As Decimal
    Public vatamount As Decimal
    Public description As New List(Of String)

    Sub New()
    End Sub

End Class
End Namespace
