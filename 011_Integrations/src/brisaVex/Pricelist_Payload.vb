' Defines the serialized shape of a price list: a root with a generation time, a count and a list
' of items, and each item carries pricing, stock and category fields plus its own list of images.
' Data nests from root to items to images. No member sets an Order, so the data-contract
' serializer writes members alphabetically within each level, not in declaration order.
Imports System.Runtime.Serialization

Namespace brisaVex


    <DataContract([Namespace]:="http://www.smart-it.co.za", Name:="pricelist")>
    Public Class Pricelist_Payload

        <DataMember()> Public Property generated As Date
        <DataMember()> Public Property count As Integer
        ''' <summary>
        ''' Starts as an empty list so items can be added at once; count is a separate member and
        ''' nothing here keeps it equal to items.Count.
        ''' </summary>
        <DataMember()> Public Property items As New List(Of Item)

        <DataContract([Namespace]:="http://www.smart-it.co.za", Name:="item")>
        Public Class Item
            <DataMember()> Public Property code As String
            <DataMember()> Public Property name As String
            <DataMember()> Public Property description_short As String
            <DataMember()> Public Property description_long As String
            <DataMember()> Public Property barcode As String
            <DataMember()> Public Property category As String
            <DataMember()> Public Property status As String
            ''' <summary>
            ''' Nullable, so stock on hand can stay unset (Nothing), while the price fields always
            ''' hold a value, zero by default.
            ''' </summary>
            <DataMember()> Public Property onhand As Decimal?
            <DataMember()> Public Property price_inclusive As Decimal
            <DataMember()> Public Property price_exclusive As Decimal
            <DataMember()> Public Property recommended_retail_price_incl As Decimal
            <DataMember()> Public Property rrp_special_price_incl As Decimal
            <DataMember()> Public Property rrp_special_begin As Date
            <DataMember()> Public Property rrp_special_end As Date
            <DataMember()> Public Property reference_price As Decimal
            <DataMember()> Public Property images As New List(Of ItemImage)
            <DataMember()> Public Property stockno As Integer = 0
            <DataMember()> Public Property custom_list1 As String
            <DataMember()> Public Property custom_list2 As String
            <DataMember()> Public Property custom_list3 As String
            <DataMember()> Public Property custom_list4 As String
            <DataMember()> Public Property brand_name As String

            <DataContract([Namespace]:="http://www.smart-it.co.za", Name:="item")>
            Public Class ItemImage
                <DataMember()> Public Property name As String
                <DataMember()> Public Property position As Integer
                <DataMember()> Public Property url As String
                ''' <summary>
                ''' Has no DataMember attribute, so under DataContract's opt-in rules it is never
                ''' serialized and lives only on the in-memory object.
                ''' </summary>
                Public Property docimageno As Integer = 0
            End Class

        End Class

    End Class

End Namespace
