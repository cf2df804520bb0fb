' Extends a sales order lookup row with its fully loaded sales order, whose contact email Email
' returns, empty until LoadMore runs.
Imports melredor.Quote
Namespace Queries
Public Class FreshdeskBulkSendRecipient
    Inherits sales_order_lookup

    Public Sub LoadMore(ByVal ddx As MelreDorContext)
        Me._so = ddx.Load(Of Qu_Sales_Order)(salesorderno)
        ' Email has no setter, so its change is signalled here.
        PropertyHasChanged("Email")

    End Sub

    Private _so As Qu_Sales_Order

    Public Function GetSalesOrder() As Qu_Sales_Order
        Return Me._so
    End Function

    Public ReadOnly Property Email() As String
        Get
            If _so Is Nothing Then Return String.Empty
            Return _so.contact_email

        End Get
    End Property

End Class
End Namespace
