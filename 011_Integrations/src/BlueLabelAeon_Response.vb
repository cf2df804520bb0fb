Imports System.Xml.Serialization
Imports AppCore

''' <summary>
''' Generic reply envelope; T is the type of the &lt;data&gt; element. The root must be
''' &lt;response&gt; with no namespace. RawPayload is not in the reply and is set after
''' deserializing.
''' </summary>
<XmlRoot("response", Namespace:="")>
Public Class BlueLabelAeon_Response(Of T)
    '<response Version=’1.0’>
    '<SessionId>ahbzhpry</SessionId>
    '<EventType>Voucher</EventType>
    '<event>
    '<EventCode>0100</EventCode>
    '</event>
    '<data>
    '<Info>Total Transaction Amount Purchased in Current Month:</Info> 
    '<Info2>79.12</Info2>

    Public Property RawPayload As String
    <XmlAttribute("Version")>
    Public Property Version As String
    Public Property SessionId As String
    Public Property EventType As String
    Public Property [event] As BLT_Event

    Public Class BLT_Event
        ''' <summary>
        ''' Parsed as Integer, so "0100" becomes 100.
        ''' </summary>
        Public Property EventCode As Integer
    End Class

    Public Property data As T


End Class
