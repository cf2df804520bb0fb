' Binds the "@attributes" paging block; ReadAttributes reads only it, so count can be checked
' before the rest is deserialized.
Imports Newtonsoft.Json

Namespace LightspeedRetail
Public Class Attributes
    Public Property count As Integer
    Public Property offset As Integer
    Public Property limit As Integer
    Public Property href As String
End Class

Public Class ReadAttributes
    <JsonProperty(PropertyName:="@attributes")> Public Property Attributes As Attributes
End Class

End Namespace
