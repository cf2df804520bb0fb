' Holds a deserialized reply: keyed data values plus untyped extensions.
Imports System

Namespace Shopify
Public Class QueryResult(Of T)
    Public Property data As Dictionary(Of String, T)
    Public Property extensions As Dictionary(Of String, Object)
End Class
End Namespace
