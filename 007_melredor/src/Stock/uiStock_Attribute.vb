' Simple holder that pairs an attribute name with a stock number.
Namespace Stock
Public Class uiStock_Attribute
    Public Property Name As String
    Public Property stockno As Integer
End Class
End Namespace
