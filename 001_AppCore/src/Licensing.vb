' Computes and checks Verhoeff check digits on decimal strings, and turns a License into an
' encrypted JSON license file string and back. The Verhoeff functions share the static tables and
' the digit-reversal helper. The license file functions wrap a private version-1 record. That
' record is serialized with ServiceStack's JsonSerializer and passed through LicenseV2's AES
' string routines, so FromLicenseFileString reads what LicenseFileString writes.
Imports ServiceStack.Text
Imports System
Imports System.IO
Public Class Verhoeff
    ''' <summary>
    ''' Combining table, indexed by (running check, permuted digit); each loop step folds one digit
    ''' into the running check.
    ''' </summary>
    Private Shared d(,) As Integer = New Integer(,) _
        { _
            {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}, _
            {1, 2, 3, 4, 0, 6, 7, 8, 9, 5}, _
            {2, 3, 4, 0, 1, 7, 8, 9, 5, 6}, _
            {3, 4, 0, 1, 2, 8, 9, 5, 6, 7}, _
            {4, 0, 1, 2, 3, 9, 5, 6, 7, 8}, _
            {5, 9, 8, 7, 6, 0, 4, 3, 2, 1}, _
            {6, 5, 9, 8, 7, 1, 0, 4, 3, 2}, _
            {7, 6, 5, 9, 8, 2, 1, 0, 4, 3}, _
            {8, 7, 6, 5, 9, 3, 2, 1, 0, 4}, _
            {9, 8, 7, 6, 5, 4, 3, 2, 1, 0} _
        }
    ''' <summary>
    ''' Position-dependent digit permutation with 8 rows, which is why callers index it with Mod 8.
    ''' </summary>
    Private Shared p(,) As Integer = New Integer(,) _
        { _
            {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}, _
            {1, 5, 7, 6, 2, 8, 3, 0, 9, 4}, _
            {5, 8, 0, 3, 7, 9, 6, 1, 4, 2}, _
            {8, 9, 1, 6, 0, 4, 3, 5, 2, 7}, _
            {9, 4, 5, 3, 1, 2, 6, 8, 7, 0}, _
            {4, 2, 8, 6, 5, 7, 3, 9, 0, 1}, _
            {2, 7, 9, 3, 8, 0, 6, 4, 1, 5}, _
            {7, 0, 4, 6, 9, 1, 3, 2, 5, 8} _
        }
    ''' <summary>
    ''' Maps the final running check to the digit that would bring the fold back to zero.
    ''' </summary>
    Private Shared inv() As Integer = {0, 4, 3, 2, 1, 5, 6, 7, 8, 9}
    'method to validate Verhoeff algorithm
    Public Shared Function validateVerhoeff(ByVal num As String) As Boolean
        Dim c As Integer = 0
        Dim myArray() As Integer = StringToReversedIntArray(num)

        For i As Integer = 0 To myArray.Length - 1
            ' After reversal the check digit sits at position 0, so positions run unshifted; the
            ' string is valid when the fold ends at zero, and an empty string folds nothing and
            ' counts as valid.
            c = d(c, p(i Mod 8, myArray(i)))
        Next i

        If c.Equals(0) Then
            Return True
        Else

            Return False
        End If
    End Function

    'Method to Generate Verhoeff algorithm
    Public Shared Function generateVerhoeff(ByVal num As String) As String
        Dim c As Integer = 0
        Dim myArray() As Integer = StringToReversedIntArray(num)

        For i As Integer = 0 To myArray.Length - 1
            ' Positions shift by one because the digit being generated will occupy position 0.
            ' Example "236": reversed 6,3,2 gives running values 3, 1, 2, and inv(2) yields "3",
            ' so "2363" passes validateVerhoeff.
            c = d(c, p((i + 1) Mod 8, myArray(i)))
        Next i

        Return inv(c).ToString()
    End Function

    'Converts Given String into int Array and Reverse it because the Algorithm Starts from Right to Left
    Private Shared Function StringToReversedIntArray(ByVal str As String) As Integer()
        Dim myArray(str.Length - 1) As Integer
        For i As Integer = 0 To str.Length - 1
            ' Any non-digit character makes CInt throw, so both public functions require digits
            ' only.
            myArray(i) = CInt(str.Substring(i, 1))
        Next i
        Array.Reverse(myArray)

        Return myArray
    End Function

End Class

Public Class LicenseFileV1

    Public Shared Function LicenseFileString(lic As License) As String
        If lic.license_code Is Nothing Then
            Throw New Exception("license_code empty")
        End If
        Dim fileString As String

        ' The version is fixed at 1 so FromLicenseFileString can reject any other layout.
        Dim lf As New LicenseFile With {.LicenseFileVersion = 1, .LicenseKey = lic.license_code, .Modules = lic.Modules.ToDictionary}
        Dim jss As New JsonSerializer(Of LicenseFile)
        Dim jso As String = jss.SerializeToString(lf)

        fileString = LicenseV2.AESEncryptString(jso)

        Return fileString
    End Function

    Public Shared Function FromLicenseFileString(lfs As String) As License
        ' returns valid License object from License File String
        ' or an invalid object with isValid = False
        ' LicenseFile Version 1

        Dim lic As New License

        ' Failures in decryption, parsing, the version check or key decoding all land in the
        ' catch, so callers get a License flagged invalid instead of an exception.
        Try
            Dim LicenseFileString As String = LicenseV2.AESDecryptString(lfs)
            Dim jss As New JsonSerializer(Of LicenseFile)
            Dim lf As LicenseFile = jss.DeserializeFromString(LicenseFileString)
            If lf.LicenseFileVersion <> 1 Then
                Throw New Exception($"Expected LicenseFileVersion 1 was {lf.LicenseFileVersion}")
            End If
            lic.DecodeLicenseKey(lf.LicenseKey, Nothing)
            lic.Modules.FromDictionary(lf.Modules)
        Catch ex As Exception
            lic.isValid = False
            lic.isNotValidReason = "Error Decoding License File - Modification Suspected"
        End Try


        Return lic
    End Function
    ''' <summary>
    ''' Private serialized shape of a license file; its property names become the JSON field names.
    ''' </summary>
    Private Class LicenseFile
        Public Property LicenseFileVersion As Integer
        Public Property LicenseKey As String
        Public Property Modules As Dictionary(Of String, Boolean)
    End Class

End Class
