Imports Newtonsoft.Json

Namespace Woocommerce
    ' The WooCommerce REST v3 objects the sync reads and writes; property names are WooCommerce's JSON
    ' field names. Prices travel as strings (the client serialises decimals as strings).

    Public Class Links
        Public Property self As List(Of Href)
        Public Property collection As List(Of Href)
        Public Class Href
            Public Property href As String
        End Class
    End Class

    Public Class Category
        Public Property id As Integer
        Public Property name As String
        Public Property slug As String
        Public Property parent As Integer
    End Class

    Public Class Attribute
        Public Property id As Integer
        Public Property name As String
        Public Property slug As String
    End Class

    Public Class ProductImage
        Public Property id As Integer?
        Public Property src As String
        Public Property name As String
        Public Property alt As String
    End Class

    Public Class GenericSettings
        Public Property id As String
        Public Property label As String
        Public Property value As String
    End Class

    Public Class Product
        Public Property id As Integer
        Public Property name As String
        Public Property sku As String
        Public Property type As String
        Public Property status As String
        Public Property description As String
        Public Property short_description As String
        Public Property permalink As String
        Public Property variations As List(Of Integer)
        Public Property manage_stock As Boolean?
        Public Property stock_quantity As Integer?
        Public Property regular_price As Decimal?
        Public Property sale_price As Decimal?
        Public Property on_sale As Boolean?
        Public Property date_on_sale_from As Date?
        Public Property date_on_sale_to As Date?
        Public Property categories As List(Of Category)
        Public Property images As List(Of ProductImage)
        Public Property locations As List(Of StockLocationQuantity)
    End Class

    Public Class ProductVariant
        Public Property id As Integer?
        Public Property sku As String
        Public Property permalink As String
        Public Property manage_stock As Boolean?
        Public Property stock_quantity As Decimal?
        Public Property regular_price As Decimal?
        Public Property sale_price As Decimal?
        Public Property on_sale As Boolean?
        Public Property date_on_sale_from As Date?
        Public Property date_on_sale_to As Date?
        Public Property locations As List(Of StockLocationQuantity)
    End Class

    ''' <summary>
    ''' Products sent in one POST products/batch; WooCommerce takes at most 100 per request.
    ''' </summary>
    Public Class ProductBatch
        Public Const MaxItems As Integer = 100
        Public Property update As New List(Of Product)
        Public ReadOnly Property Count As Integer
            Get
                Return update.Count
            End Get
        End Property
        Public Function IsFull() As Boolean
            Return update.Count >= MaxItems
        End Function
        Public Sub Clear()
            update.Clear()
        End Sub
        ''' <summary>
        ''' Drops the read-only fields a batch update must not send back.
        ''' </summary>
        Public Sub Calc()
            For Each p In update
                p.permalink = Nothing
                p.variations = Nothing
            Next
        End Sub
    End Class

    Public Class ProductBatchResponse
        Public Property update As New List(Of BatchItem)
        Private _errors As New List(Of Exception)
        Public Class BatchItem
            Public Property id As Integer
            Public Property sku As String
            Public Property [error] As WooCommerceError
        End Class
        ''' <summary>
        ''' Collects the per-item errors WooCommerce reports inside a successful batch reply.
        ''' </summary>
        Public Sub Calc()
            _errors.Clear()
            If update Is Nothing Then Return
            For Each i In update
                If i.error IsNot Nothing Then _errors.Add(New WooCommerceException(i.error, $"Product {i.id} {i.sku}"))
            Next
        End Sub
        Public Function GetErrors() As List(Of Exception)
            Return _errors
        End Function
    End Class

    Public Class MetaData
        Public Property id As Integer?
        Public Property key As String
        Public Property value As Object
    End Class

    Public Class Address
        Public Property first_name As String
        Public Property last_name As String
        Public Property company As String
        Public Property address_1 As String
        Public Property address_2 As String
        Public Property city As String
        Public Property state As String
        Public Property postcode As String
        Public Property country As String
        Public Property email As String
        Public Property phone As String
        ''' <summary>
        ''' The address as text, one non-empty part a line.
        ''' </summary>
        Public Function asLines() As String
            Dim parts = {String.Format("{0} {1}", first_name, last_name).Trim, company, address_1, address_2, city, state, postcode, country}
            Return String.Join(vbCrLf, parts.Where(Function(p) Not String.IsNullOrWhiteSpace(p)))
        End Function
    End Class

    Public Class LineItem
        Public Property id As Integer
        Public Property name As String
        Public Property sku As String
        Public Property quantity As Decimal
        Public Property subtotal As Decimal
        Public Property total As Decimal
        Public Property total_tax As Decimal
    End Class

    Public Class CouponLine
        Public Property id As Integer
        Public Property code As String
        Public Property discount As Decimal
        Public Property discount_tax As Decimal
    End Class

    Public Class ShippingLine
        Public Property id As Integer
        Public Property method_title As String
        Public Property total As Decimal
        Public Property total_tax As Decimal
    End Class

    Public Class Order
        Public Property id As Integer
        Public Property number As String
        Public Property status As String
        Public Property date_created As Date
        Public Property total As Decimal
        Public Property customer_note As String
        Public Property payment_method_title As String
        Public Property billing As Address
        Public Property shipping As Address
        Public Property line_items As New List(Of LineItem)
        Public Property coupon_lines As New List(Of CouponLine)
        Public Property shipping_lines As New List(Of ShippingLine)
        Public Property meta_data As New List(Of MetaData)

        Public Function FindMetaByKey(key As String) As MetaData
            If meta_data Is Nothing Then Return Nothing
            Return meta_data.FirstOrDefault(Function(m) m.key = key)
        End Function
    End Class

    ''' <summary>
    ''' The error body WooCommerce answers with: {code, message, data:{status}}.
    ''' </summary>
    Public Class WooCommerceError
        Public Property code As String
        Public Property message As String
        Public Property data As ErrorData
        Public Class ErrorData
            Public Property status As Integer
        End Class
    End Class

    Public Class WooCommerceException
        Inherits Exception
        Public ReadOnly Property WCError As WooCommerceError
        Public Sub New(err As WooCommerceError, Optional context As String = Nothing)
            MyBase.New(String.Join(" ", {context, err.code, err.message}.Where(Function(s) Not String.IsNullOrEmpty(s))))
            WCError = err
        End Sub
    End Class
End Namespace
