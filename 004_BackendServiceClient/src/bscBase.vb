Imports ServiceStack.Text

''' <summary>
''' Base of the request/response classes read from JSV text.
''' </summary>
Public Class bscBase
    Public Shared Function fromJSV(Of T)(s As String) As T
        Return TypeSerializer.DeserializeFromString(Of T)(s)
    End Function
End Class
