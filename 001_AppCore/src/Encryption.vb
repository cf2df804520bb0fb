Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The parts of the hybrid envelope in Utils (EncryptUsingSIPublicKey / DecryptUsingSIPrivateKey):
''' bytes with text and base64 views, a symmetric cipher with a random key and IV, and RSA to wrap
''' that key.
''' </summary>
Namespace Encryption

    Public Class Data
        Private _enc As Encoding = Encoding.UTF8

        Public Property Bytes As Byte() = New Byte() {}

        Public Sub New()
        End Sub

        Public Sub New(b As Byte())
            Bytes = b
        End Sub

        Public Sub New(s As String, enc As Encoding)
            _enc = enc
            Bytes = enc.GetBytes(s)
        End Sub

        Public Property Base64 As String
            Get
                Return Convert.ToBase64String(Bytes)
            End Get
            Set(value As String)
                Bytes = Convert.FromBase64String(value)
            End Set
        End Property

        Public Function ToBase64() As String
            Return Base64
        End Function

        ''' <summary>
        ''' The bytes read as text in the encoding given when this was made (UTF-8 otherwise).
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _enc.GetString(Bytes)
        End Function
    End Class

    Public Class Symmetric
        Public Enum Provider
            Rijndael
        End Enum

        Private ReadOnly _alg As SymmetricAlgorithm

        ''' <summary>
        ''' With randomKeyAndIV a new random key and IV are made; otherwise both must be set before
        ''' use.
        ''' </summary>
        Public Sub New(p As Provider, randomKeyAndIV As Boolean)
            _alg = New RijndaelManaged
            If randomKeyAndIV Then
                _alg.GenerateKey()
                _alg.GenerateIV()
            End If
        End Sub

        Public Property Key As Data
            Get
                Return New Data(_alg.Key)
            End Get
            Set(value As Data)
                _alg.Key = value.Bytes
            End Set
        End Property

        Public Property IntializationVector As Data
            Get
                Return New Data(_alg.IV)
            End Get
            Set(value As Data)
                _alg.IV = value.Bytes
            End Set
        End Property

        Public Function Encrypt(d As Data) As Data
            Using t = _alg.CreateEncryptor()
                Return New Data(t.TransformFinalBlock(d.Bytes, 0, d.Bytes.Length))
            End Using
        End Function

        Public Function Decrypt(d As Data) As Data
            Using t = _alg.CreateDecryptor()
                Return New Data(t.TransformFinalBlock(d.Bytes, 0, d.Bytes.Length))
            End Using
        End Function
    End Class

    Public Class Asymmetric

        Public Class PublicKey
            Friend Xml As String
            Public Sub LoadFromXml(s As String)
                Xml = s
            End Sub
        End Class

        Public Class PrivateKey
            Friend Xml As String
            Public Sub LoadFromXml(s As String)
                Xml = s
            End Sub
        End Class

        Public Function Encrypt(d As Data, key As PublicKey) As Data
            Using rsa As New RSACryptoServiceProvider
                rsa.FromXmlString(key.Xml)
                Return New Data(rsa.Encrypt(d.Bytes, True))
            End Using
        End Function

        Public Function Decrypt(d As Data, key As PrivateKey) As Data
            Using rsa As New RSACryptoServiceProvider
                rsa.FromXmlString(key.Xml)
                Return New Data(rsa.Decrypt(d.Bytes, True))
            End Using
        End Function
    End Class

End Namespace
