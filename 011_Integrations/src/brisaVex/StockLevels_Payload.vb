' Maps stock-level XML to objects with XmlSerializer: a "stocklevels" root carries header
' attributes and a list of items, each with per-location quantities, and a wrapper root holds one
' such payload per customer.
Imports System.Xml.Serialization

Namespace brisaVex
<XmlRoot("stocklevels", [Namespace]:="")> _
Public Class StockLevels_Payload
    <XmlAttribute> _
    Public Property name As String
    <XmlAttribute> _
    Public Property generated As Date
    <XmlAttribute> _
    Public Property count As Integer
    <XmlAttribute> _
    Public Property customerno As Integer


    ''' <summary>
    ''' With no name given, the container element is "items", and each entry is an "item" element.
    ''' </summary>
    <XmlArray, XmlArrayItem("item")> _
    Public Property items As New List(Of Item)

    Public Class Item

        Public Property stockno As Integer = 0
        Public Property onhand As Decimal
        Public Property reserved As Decimal
        Public Property available As Decimal
        Public Property supplier_on_hand As Decimal

        <XmlArray("locations"), XmlArrayItem("location")> _
        Public Property perlocation As New List(Of StockLevelDetail)
        Public Property code As String
    End Class

    Public Class StockLevelDetail
        Public Property name As String
        Public Property quantity_on_hand As Decimal
    End Class
End Class

<XmlRoot("customer-stocklevels", [Namespace]:="")> _
Public Class StockLevelsAll_Payload
    ''' <summary>
    ''' XmlElement puts each payload directly under the root as a repeated sibling, with no list
    ''' container.
    ''' </summary>
    <XmlElement("customer-stocklevel", [Namespace]:="")> _
    Public levels As New List(Of StockLevels_Payload)
End Class

End Namespace
