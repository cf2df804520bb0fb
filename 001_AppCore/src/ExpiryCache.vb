Imports System.Collections.Generic

Public Class ExpiryCache

    Dim cache As New Dictionary(Of String, Object)
    Dim cacheAge As New Dictionary(Of String, DateTime)
    Dim expiry As Integer = 60

    ''' <summary>
    ''' returns true if the cache contains the key regardless of the expiry
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsIgnoreExpiry(key As String) As Boolean
        Return cache.ContainsKey(key)
    End Function

    ''' <summary>
    ''' returns true when the cache contains a valid key that has not exceeded its expiry limit of 60 seconds
    ''' </summary>
    ''' <param name="key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Contains(key As String) As Boolean

        'no such key
        If Not cacheAge.ContainsKey(key) Then
            Return False
        End If

        'if expired return false
        If (DateTime.Now - cacheAge(key)).TotalSeconds > expiry Then
            Return False
        End If

        'check the cache is valid
        Return cache.ContainsKey(key)

    End Function

    Public Sub SetC(key As String, value As Object)
        cacheAge(key) = DateTime.Now
        cache(key) = value

    End Sub

    Public Function getC(key As String) As Object

        Return cache(key)

    End Function

    Public Sub Clear()
        cache.Clear()
        cacheAge.Clear()
    End Sub

    Public ReadOnly Property Keys() As List(Of String)
        Get
            Return cache.Keys.ToList
        End Get
    End Property

End Class
