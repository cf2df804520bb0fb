' Shapes of the item list response. ItemsResponse pairs the "@attributes" paging block with the
' page's items. Item keeps most fields as strings, except itemID, which Items uses as its numeric
' paging cursor. Prices and ItemShops wrap their lists and create them empty in their
' constructors, so once a wrapper is assigned its list can be filled without a null check.
Namespace LightspeedRetail
Public Class ItemsResponse
    '"@attributes": {"count":"2640","offset":"0","limit":"100","href":"/API/Account/104670/Item.json?load_relations=[\"ItemShops\"]&orderby=itemID&itemID=%3E%2C0&manufacturerID=4"},

    <Newtonsoft.Json.JsonProperty(PropertyName:="@attributes")> Public Property Attributes As Attributes

    ''' <summary>
    ''' Holds only the current page; Attributes.count is the total still matching the request's
    ''' filter.
    ''' </summary>
    Public Property Item As List(Of Item)
End Class
Public Class Item
    ''' <summary>
    ''' An Integer so it can be assigned straight to the paging offset in Items.
    ''' </summary>
    Public Property itemID As Integer
    Public Property systemSku As String
    Public Property defaultCost As String
    Public Property avgCost As String
    Public Property discountable As String
    Public Property tax As String
    Public Property archived As String
    Public Property itemType As String
    Public Property serialized As String
    Public Property description As String
    Public Property modelYear As String
    Public Property upc As String
    Public Property ean As String
    Public Property customSku As String
    Public Property manufacturerSku As String
    Public Property createTime As String
    Public Property timeStamp As String
    Public Property publishToEcom As String
    Public Property categoryID As String
    Public Property taxClassID As String
    Public Property departmentID As String
    Public Property itemMatrixID As String
    Public Property manufacturerID As String
    Public Property seasonID As String
    Public Property defaultVendorID As String

    ''' <summary>
    ''' Left Nothing on a new Item until assigned; only the wrapper's inner list is pre-created.
    ''' </summary>
    Public Property Prices As Prices

    ''' <summary>
    ''' Filled because Items requests the ItemShops relation in its query.
    ''' </summary>
    Public Property ItemShops As ItemShops
End Class

Public Class Prices
    Public Sub New()
        Me.ItemPrice = New List(Of ItemPrice)
    End Sub
    Public Property ItemPrice As List(Of ItemPrice)
End Class
Public Class ItemPrice
    '"Prices": {"ItemPrice": [
    '{"amount":"150.00",
    '"useTypeID":"1",
    '"useType":"Default"},
    '              {"amount":"0.00",
    '"useTypeID":"2",
    '"useType":"MSRP"},
    '              {"amount":"0.0000",
    '"useTypeID":"3",
    '"useType":"Online"}]},
    Public Property amount As String
    Public Property useTypeID As String
    Public Property useType As String
End Class
Public Class ItemShops
    Public Sub New()
        Me.ItemShop = New List(Of ItemShop)
    End Sub
    Public Property ItemShop As List(Of ItemShop)
End Class


End Namespace
