Imports System.Security.Cryptography

Public Class HashBuilder
    Private _s As String = ""

    Public Sub add(ob As Object)
        If ob Is Nothing Then
            _s += "[Nothing]"
        Else
            _s += ob.ToString
        End If
    End Sub

    Public ReadOnly Property MD5Hash() As String
        'Get the hash code using MD5 hashing
        Get
            Return Utils.MD5string(_s)
        End Get
    End Property

    Public ReadOnly Property Sha512Hash() As String
        Get
            Return Utils.SHA512string(_s)
        End Get
    End Property

    Public ReadOnly Property Sha1Hash() As String
        Get
            Return Utils.SHA1string(_s)
        End Get
    End Property

End Class
