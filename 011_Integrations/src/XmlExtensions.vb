Imports System.Runtime.CompilerServices
Imports System.Xml.Linq

''' <summary>
''' Small XElement helpers used by the price-list parsers.
''' </summary>
Public Module XmlExtensions
    ''' <summary>
    ''' True when the element has a child element of that name.
    ''' </summary>
    <Extension()>
    Public Function HasElement(x As XElement, name As XName) As Boolean
        Return x.Element(name) IsNot Nothing
    End Function
End Module
