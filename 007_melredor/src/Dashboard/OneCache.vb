' Memoizes values by string key: the first Cache call for a key runs the delegate and stores its
' result, and later calls return that stored result.
Namespace Dashboard
Public Class OneCache

    Delegate Function GetVal() As Object
    Dim _cache As New Dictionary(Of String, Object)()
    Public Sub New()

    End Sub

    Public Function Cache(key As String, act As GetVal) As Object
        If _cache.ContainsKey(key) Then Return _cache(key)
        _cache(key) = act()
        Return _cache(key)
    End Function

End Class
End Namespace
