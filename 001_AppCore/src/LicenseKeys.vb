Imports System.Numerics

''' <summary>
''' Licence key layout shared by the key versions. A key is the version digit followed by one
''' number in License's base-32 letters, grouped in threes with dashes. The number holds a marker
''' bit, the edition, company count, computer count, expiry month and licence counter, and then a
''' check value computed over those fields (and, for version 1, the machine's request code). A key
''' whose check does not match its fields, or that holds letters outside the alphabet, is refused.
''' </summary>
Public MustInherit Class LicenseKeyFormat

    Public Property LicenseCounter As Integer

    Protected MustOverride ReadOnly Property Version As Integer
    ''' <summary>
    ''' Bits for the company count: the only field whose width differs between versions.
    ''' </summary>
    Protected MustOverride ReadOnly Property CompanyBits As Integer

    Private Const EditionBits As Integer = 4
    Private Const ComputerBits As Integer = 10
    Private Const MonthBits As Integer = 12
    Private Const CounterBits As Integer = 20
    Private Const CheckBits As Integer = 30
    Private Const FirstYear As Integer = 2000

    Private Shared Function Fits(v As Long, bits As Integer) As Boolean
        Return v >= 0 AndAlso v < (1L << bits)
    End Function

    Private Function CheckValue(fields As BigInteger, binding As String) As BigInteger
        Dim h = Utils.SHA1string(String.Format("{0}:{1}:{2}", Version, fields, binding))
        Return BigInteger.Parse("0" & h.Substring(0, 10), Globalization.NumberStyles.HexNumber) And ((BigInteger.One << CheckBits) - 1)
    End Function

    Protected Function MakeKey(lic As License, binding As String) As String
        Dim months As Long = (lic.ExpiryDate.Year - FirstYear) * 12 + lic.ExpiryDate.Month - 1
        If Not Fits(lic.Edition, EditionBits) OrElse Not Fits(lic.CompanyCount, CompanyBits) OrElse Not Fits(lic.ComputerCount, ComputerBits) _
            OrElse Not Fits(months, MonthBits) OrElse Not Fits(LicenseCounter, CounterBits) Then
            Throw New ArgumentOutOfRangeException("lic", "License values do not fit a version " & Version & " key")
        End If

        Dim n As BigInteger = BigInteger.One
        n = (n << EditionBits) Or CInt(lic.Edition)
        n = (n << CompanyBits) Or lic.CompanyCount
        n = (n << ComputerBits) Or lic.ComputerCount
        n = (n << MonthBits) Or months
        n = (n << CounterBits) Or LicenseCounter
        n = (n << CheckBits) Or CheckValue(n, binding)

        Return Version.ToString & "-" & lic.string3groups(lic.encode(n))
    End Function

    Private Shared Function Take(ByRef n As BigInteger, bits As Integer) As Integer
        Dim v = CInt(n And ((BigInteger.One << bits) - 1))
        n >>= bits
        Return v
    End Function

    Protected Sub ReadKey(key As String, binding As String, lic As License)
        lic.isValid = False
        Dim body = key.Replace("-", "").Replace(" ", "").ToUpperInvariant
        If body.Length < 2 OrElse body.Substring(0, 1) <> Version.ToString Then
            lic.isNotValidReason = "License Key Malformed"
            Return
        End If
        body = body.Substring(1)
        Dim n As BigInteger = lic.decode(body)
        ' Letters outside the alphabet decode to something that does not encode back to them.
        If n <= 0 OrElse lic.encode(n) <> body Then
            lic.isNotValidReason = "License Key Malformed"
            Return
        End If

        Dim check = n And ((BigInteger.One << CheckBits) - 1)
        Dim fields = n >> CheckBits
        If check <> CheckValue(fields, binding) Then
            lic.isNotValidReason = "License Key Invalid"
            Return
        End If

        Dim counter = Take(fields, CounterBits)
        Dim months = Take(fields, MonthBits)
        Dim computers = Take(fields, ComputerBits)
        Dim companies = Take(fields, CompanyBits)
        Dim edition = Take(fields, EditionBits)
        If fields <> BigInteger.One OrElse Not [Enum].IsDefined(GetType(License.ProgramEdition), edition) Then
            lic.isNotValidReason = "License Key Malformed"
            Return
        End If

        LicenseCounter = counter
        lic.Edition = CType(edition, License.ProgramEdition)
        lic.CompanyCount = companies
        lic.ComputerCount = computers
        lic.ExpiryDate = Utils.DateLastDayOfMonth(New Date(FirstYear + months \ 12, months Mod 12 + 1, 1))
        lic.isValid = True
        lic.isNotValidReason = ""
    End Sub

End Class

''' <summary>
''' Version 1 keys are bound to one machine: the check value covers the machine's request code.
''' </summary>
Public Class LicenseV1
    Inherits LicenseKeyFormat

    Protected Overrides ReadOnly Property Version As Integer
        Get
            Return 1
        End Get
    End Property
    Protected Overrides ReadOnly Property CompanyBits As Integer
        Get
            Return 7
        End Get
    End Property

    Private Shared _RequestCode As String = Nothing
    ''' <summary>
    ''' This machine's request code, from its stable hardware ID. It is computed once per process.
    ''' </summary>
    Public Shared ReadOnly Property RequestCode As String
        Get
            If _RequestCode Is Nothing Then
                Dim l As New License
                Dim h = Utils.MD5string(Utils.uniqueHardwareID3Stable())
                _RequestCode = l.string3groups(l.encode(Long.Parse(h.Substring(0, 12), Globalization.NumberStyles.HexNumber)))
            End If
            Return _RequestCode
        End Get
    End Property

    Public Function GenerateLicenseKey(requestCode As String, lic As License) As String
        Return MakeKey(lic, requestCode.Replace("-", "").ToUpperInvariant)
    End Function

    Public Sub DecodeLicenseKey(key As String, requestCode As String, lic As License)
        ReadKey(key, requestCode.Replace("-", "").ToUpperInvariant, lic)
    End Sub
End Class

''' <summary>
''' Version 2 keys are not bound to a machine and carry the issuing licence counter.
''' </summary>
Public Class LicenseV2
    Inherits LicenseKeyFormat

    Protected Overrides ReadOnly Property Version As Integer
        Get
            Return 2
        End Get
    End Property
    Protected Overrides ReadOnly Property CompanyBits As Integer
        Get
            Return 7
        End Get
    End Property

    Public Function GenLicenseKey(lic As License) As String
        Return MakeKey(lic, "")
    End Function

    Public Sub DecodeLicenseString(key As String, lic As License)
        ReadKey(key, "", lic)
    End Sub

    Private Shared Function FileCipher() As Security.Cryptography.SymmetricAlgorithm
        Dim aes = Security.Cryptography.Aes.Create()
        Using kdf As New Security.Cryptography.Rfc2898DeriveBytes("sibackend licence file", Text.Encoding.UTF8.GetBytes("LicenseFileV1"), 1000)
            aes.Key = kdf.GetBytes(32)
        End Using
        Return aes
    End Function

    ''' <summary>
    ''' Licence file text: base64 of a fresh IV followed by the AES-CBC ciphertext of s.
    ''' </summary>
    Public Shared Function AESEncryptString(s As String) As String
        Using aes = FileCipher()
            aes.GenerateIV()
            Using enc = aes.CreateEncryptor()
                Dim plain = Text.Encoding.UTF8.GetBytes(s)
                Dim c = enc.TransformFinalBlock(plain, 0, plain.Length)
                Return Convert.ToBase64String(aes.IV.Concat(c).ToArray)
            End Using
        End Using
    End Function

    Public Shared Function AESDecryptString(s As String) As String
        Dim all = Convert.FromBase64String(s)
        Using aes = FileCipher()
            aes.IV = all.Take(16).ToArray
            Using dec = aes.CreateDecryptor()
                Return Text.Encoding.UTF8.GetString(dec.TransformFinalBlock(all, 16, all.Length - 16))
            End Using
        End Using
    End Function
End Class

''' <summary>
''' Version 3 keys are version 2 keys with room for 100 or more companies.
''' </summary>
Public Class LicenseV3
    Inherits LicenseKeyFormat

    Protected Overrides ReadOnly Property Version As Integer
        Get
            Return 3
        End Get
    End Property
    Protected Overrides ReadOnly Property CompanyBits As Integer
        Get
            Return 16
        End Get
    End Property

    Public Function GenLicenseKey(lic As License) As String
        Return MakeKey(lic, "")
    End Function

    Public Sub DecodeLicenseString(key As String, lic As License)
        ReadKey(key, "", lic)
    End Sub
End Class
