' Defines the XML document sent for one day's sales: a sales root with name, generated and count
' attributes, and an items element holding one item element per sale line. XmlSerializer writes
' each Item property as a child element named as it stands.
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace brisaVex
<XmlRoot("sales", Namespace:="")>
Public Class SalesData_Payload

    <XmlAttribute()>
    Property name As String
    <XmlAttribute()>
    Property generated As DateTime
    <XmlAttribute()>
    Property count As Integer

    <XmlArray("items"), XmlArrayItem("item")>
    Property items As New List(Of Item)

    Public Class Item
        Property stockno As Integer = 0
        Property quantity As Decimal
        Property unitprice_excl As Decimal
        Property turnover As Decimal
        Property description As String
        Property docno As Integer
        Property origin As String
        Property datum As DateTime
        Property stock_group As String
        Property stock_group_root As String
        Property brand As String
        Property cost As Decimal
        Property unit_cost As Decimal
        Property employee_name As String
        Property branch_name As String

    End Class

End Class
End Namespace
