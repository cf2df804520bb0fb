'ThreadSafeMemoryCache

'Purpose

'An in memory thread safe key/value pair storage engine for caching results.

'Usage

'Dim cache As New AppCore.ThreadSafeMemoryCache 'memory for the cache store
'Dim ckey As String = "Some.Unique.Key"
'Dim value As Object
'Dim ans As Boolean = cache.CacheTryGet(ckey, value)
'If Not ans Then
'    value = "My heavy processing here"
'    cache.CacheSet(ckey, value) 'this could be anything string, binary, an object.
'End If

'Do something with value ...

'Notes

'The store may contain key value pairs that are different to the return type.  It is your responsibility to know what type was stored and convert accordingly.


Imports System.Collections.Concurrent
Imports System.Threading


Public Class ThreadSafeMemoryCache

    Shared Sequence As Integer = 0

    Private __cache As ConcurrentDictionary(Of String, Object) = Nothing

    Public Property CacheID As String

    Private ReadOnly Property _cache As ConcurrentDictionary(Of String, Object)
        'Lazy load - so we can run a server instance and a client instance on the same thread.
        'Also to save memory if we are on the client.
        Get
            If __cache Is Nothing Then
                __cache = New ConcurrentDictionary(Of String, Object)
                CacheID = Interlocked.Increment(Sequence).ToString
            End If

            Return __cache
        End Get
    End Property


    Public Sub ClearCache() 'testing hook only.
        _cache.Clear()
    End Sub
    Public Function CacheTryGet(ByVal ckey As String, ByRef outvalue As Object) As Boolean
        If _cache.ContainsKey(ckey) Then
            outvalue = _cache(ckey)
            Return True
        End If
        Return False
    End Function
    Public Function CacheContains(ByVal ckey As String) As Boolean
        Return _cache.ContainsKey(ckey)
    End Function
    Public Function CacheGet(ByVal ckey As String) As Object
        If CacheContains(ckey) Then
            Return _cache(ckey)
        End If
        Return Nothing
    End Function
    Public Sub CacheSet(ByVal ckey As String, ob As Object)
        _cache(ckey) = ob
    End Sub


End Class
