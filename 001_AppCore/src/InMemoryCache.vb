Public Class InMemoryCache

    Private _name As String
    Private _memory As New ExpiryCache
    Private _lock As New Object

    Public Sub New(name As String, server As String, database As String)
        _name = String.Format("{0}:{1}", database, name)
    End Sub

    Public Function ContainsIgnoreExpiry(key As String) As Boolean
        key = String.Format("{0}:{1}", _name, key)
        Return _memory.ContainsIgnoreExpiry(key)
    End Function

    Public Function Contains(key As String) As Boolean
        key = String.Format("{0}:{1}", _name, key)
        Return _memory.Contains(key)
    End Function

    Public Sub SetC(key As String, value As Object)
        SyncLock _lock
            key = String.Format("{0}:{1}", _name, key)
            _memory.SetC(key, value)
        End SyncLock
    End Sub

    Public Function getC(key As String) As Object
        key = String.Format("{0}:{1}", _name, key)
        Return _memory.getC(key)
    End Function

    Public Sub Clear()
        _memory.Clear()
    End Sub

End Class
