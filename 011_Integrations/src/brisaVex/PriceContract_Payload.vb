' Defines the XML shape of a price contract exchanged with brisaVex. The publish task serializes
' it and the subscribe task deserializes it, so the contract and member names here fix the element
' names both sides use.
Imports System.Runtime.Serialization

Namespace brisaVex
    <DataContract(Name:="pricecontact", [Namespace]:="http://www.vendor.example")>
    Public Class PriceContract_Payload

        <DataMember>
        Public Property generated As DateTime
        <DataMember>
        Public Property count As Integer
        <DataMember>
        Public Property name As String
        <DataMember>
        Public Property pricecontractno As Integer

        <DataMember>
        Public Property items As New List(Of Item)


        <DataContract(Name:="item", [Namespace]:="http://www.vendor.example")> _
        Public Class Item
            <DataMember>
            Public Property code As String
            <DataMember>
            Public Property unitprice_exc As Decimal
            <DataMember>
            Public Property unitprice_inc As Decimal
            <DataMember>
            Public Property discount_perc As Decimal
            ''' <summary>
            ''' Remote stock number, which the subscriber looks up in its stock-item mapping before
            ''' falling back to the code; it is 0 unless set.
            ''' </summary>
            <DataMember>
            Public Property stockno As Integer = 0
        End Class

    End Class

End Namespace
