' Collects general helpers used across the application: compression and hybrid encryption of text,
' hashing and password storage, machine and client identification through WMI, network interfaces
' and terminal-server calls, number, date and string formatting, HTTP helpers, reflection-based
' field copying, and fixed-width text output. EncryptUsingSIPublicKey and DecryptUsingSIPrivateKey
' form a pair whose steps must stay mirror images: compress, encrypt, wrap in SymEncryptedData and
' encode on one side, then the reverse on the other. The identification functions are built on
' small probes, and uniqueHardwareID, uniqueHardwareID3Stable and uniqueClientMachineID each fall
' back between or combine those probe results in a fixed order. Module-level state includes one
' shared Random, the cached stable hardware ID, and process-wide ServicePointManager settings that
' the web helpers change on each call.
Imports System.Text
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports System.Net.Mail
Imports System.Globalization
Imports System.Net
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports FirebirdSql.Data.FirebirdClient

Public Module Utils

    ''' <summary>
    ''' Holds the three base64 parts of a hybrid-encrypted message: the symmetric ciphertext, the
    ''' symmetric key encrypted with the public key, and the initialization vector. It travels
    ''' between the two encryption functions as JSON through UtilClasses2.
    ''' </summary>
    Public Class SymEncryptedData
        Public Property Data As String
        Public Property KeyEncrypted As String
        Public Property IV As String
        ''' <summary>
        ''' Returns a serialized version of this object
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Serialized() As String
            Return UtilClasses2.SerializeJson(Me)
        End Function

        ''' <summary>
        ''' Rebuilds the object from JSON text of the form that Serialized produces.
        ''' </summary>
        Public Shared Function Deserialize(s As String) As SymEncryptedData
            Return UtilClasses2.DeSerializeJson(Of SymEncryptedData)(s)
        End Function
    End Class
    ''' <summary>
    ''' Copies the whole input through a GZip compressor into memory. The inner Using must end
    ''' before ToArray, because disposing the GZipStream writes its last compressed block and the
    ''' GZip footer; reading the buffer earlier would give truncated data. ToArray still works after
    ''' the GZipStream has also closed the MemoryStream, because a closed MemoryStream keeps its
    ''' buffer readable through ToArray.
    ''' </summary>
    Public Function GZipCompress(bts As Byte()) As Byte()
        Using ms As IO.MemoryStream = New IO.MemoryStream(bts)
            Using outMemoryStream As IO.MemoryStream = New IO.MemoryStream()
                Using zip As IO.Compression.GZipStream = New IO.Compression.GZipStream(outMemoryStream, IO.Compression.CompressionMode.Compress)

                    ms.CopyTo(zip)
                End Using
                Return outMemoryStream.ToArray()
            End Using

        End Using
    End Function

    ''' <summary>
    ''' Inverse of GZipCompress. Input that is not GZip data makes the GZipStream throw while
    ''' copying, and that exception reaches the caller.
    ''' </summary>
    Public Function GZipDecompress(s As Byte()) As Byte()
        Using ms As IO.MemoryStream = New IO.MemoryStream(s)
            Using zip As IO.Compression.GZipStream = New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Decompress)
                Using outMemoryStream As IO.MemoryStream = New IO.MemoryStream()
                    zip.CopyTo(outMemoryStream)
                    Return outMemoryStream.ToArray()
                End Using
            End Using
        End Using
    End Function


    ''' <summary>
    ''' Hybrid encryption. The text becomes UTF-8 bytes, is gzip-compressed, and is then encrypted
    ''' with a fresh random Rijndael key and IV; only that key is encrypted with the public key
    ''' loaded from the si_publickey resource. Compression comes before encryption because encrypted
    ''' bytes no longer compress. The result is the base64 of the UTF-8 JSON of a SymEncryptedData,
    ''' which DecryptUsingSIPrivateKey unpacks in reverse order.
    ''' </summary>
    Public Function EncryptUsingSIPublicKey(s As String) As String
        Dim asymEngine As New Encryption.Asymmetric
        Dim pub As New Encryption.Asymmetric.PublicKey
        pub.LoadFromXml(My.Resources.si_publickey)

        ' create a new symmetric crypto object. 
        ' this object creats random keys and IV by design,
        Dim sym1 As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)

        'get the key for this object
        Dim key = sym1.Key

        ' encrypt that key , using assymterical encryption
        Dim keyEncrypted As Encryption.Data = asymEngine.Encrypt(key, pub)

        ' encrypt the message , using symetric encryption
        Dim data1 As New Encryption.Data(s, System.Text.Encoding.UTF8)
        ' Each call gets a new key and IV from sym1, so encrypting the same text twice yields
        ' different output.
        Dim encrypted = sym1.Encrypt(New Encryption.Data(GZipCompress(data1.Bytes)))

        Dim sed As New SymEncryptedData
        sed.Data = encrypted.Base64
        sed.KeyEncrypted = keyEncrypted.Base64
        sed.IV = sym1.IntializationVector.Base64
        ' The JSON already holds three base64 values; the outer base64 turns the whole package
        ' into one string made only of base64 characters.
        Return New Encryption.Data(sed.Serialized, System.Text.Encoding.UTF8).ToBase64
    End Function

    ''' <summary>
    ''' Wraps a base64 string in an Encryption.Data by setting its Base64 property. The decrypt
    ''' steps take their inputs in this form.
    ''' </summary>
    Private Function EncryptionDataFromBase64(s As String) As Encryption.Data
        Dim zdt As New Encryption.Data
        zdt.Base64 = s
        Return zdt
    End Function


    ''' <summary>
    ''' Undoes EncryptUsingSIPublicKey step by step: decode the outer base64 to the JSON, recover
    ''' the symmetric key with the private key, restore the IV, decrypt the payload, then gunzip it
    ''' and read it as UTF-8. The private key must belong to the pair whose public key was used.
    ''' Each layer depends on the one before, and a failure at any step surfaces as an exception
    ''' from that step.
    ''' </summary>
    Public Function DecryptUsingSIPrivateKey(encodeds As String, priv As Encryption.Asymmetric.PrivateKey) As String
        Dim asymEngine As New Encryption.Asymmetric
        Dim sed = SymEncryptedData.Deserialize(EncryptionDataFromBase64(encodeds).ToString())
        Dim symKey = asymEngine.Decrypt(EncryptionDataFromBase64(sed.KeyEncrypted), priv)

        Dim siv = EncryptionDataFromBase64(sed.IV)

        ' A new Symmetric object starts with its own random key and IV, so both are replaced with
        ' the recovered values before decrypting.
        Dim sym1 As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
        sym1.Key = symKey
        sym1.IntializationVector = siv

        Dim data1 As New Encryption.Data(sed.Data, System.Text.Encoding.UTF8)

        Dim d = sym1.Decrypt(EncryptionDataFromBase64(sed.Data))
        ' Decompression follows decryption because the sender compressed before encrypting.
        Dim xd = GZipDecompress(d.Bytes)
        Return System.Text.Encoding.UTF8.GetString(xd)

    End Function


    ''' <summary>
    ''' Reports whether the file is held open elsewhere by trying to open it for read-write with an
    ''' exclusive read-write lock, using the legacy VB file functions. Any failure to open is
    ''' reported as True, including missing permissions or a read-only file. A path that does not
    ''' exist returns False without trying.
    ''' </summary>
    Public Function FileInUse(sFile As String) As Boolean
        If File.Exists(sFile) Then
            Try
                Dim ff As Integer = FreeFile()
                'Prova ad aprire il file 
                FileOpen(ff, sFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
                'Chiudilo se apri File
                FileClose(ff)
                Return False
            Catch
                'Errore File bloccato da unaltra applicazione
                Return True
            End Try
        End If
        Return False
    End Function

    Public Property EnableSQLloggingToConsole As Boolean = False
    Public Property EnableSQLloggingToPerfDB As Boolean = False


    ' il campo TRACE indica un codice per identificare il punto del sorgente da cui e stato invocato l'sql
    Private Sub _LogSQL(sql As String, elapsed As Decimal, strace As String)
        ' Opens a new Firebird connection on each call and inserts the trimmed SQL text, its
        ' elapsed time and the trace code into the QUERY table as parameters. Every exception is
        ' swallowed, so an unreachable database does not reach the caller; the logging is best
        ' effort.
        Try
            sql = sql.Trim
            Dim con As FbConnection
            Dim sb As New FbConnectionStringBuilder

            sb.Database = "C:\ZenvoMex\src\util\perf.fdb"
            sb.UserID = "sysdba"
            sb.Password = "<password>"
            sb.DataSource = "localhost"
            sb.Port = 55504

            con = New FbConnection(sb.ToString)
            con.Open()
            Dim cmd = con.CreateCommand()
            cmd.CommandText = "INSERT INTO QUERY (QUERY,ELAPSED,TRACE) VALUES (@QUERY,@ELAPSED,@TRACE)"
            cmd.Parameters.Add("QUERY", sql)
            cmd.Parameters.Add("ELAPSED", elapsed)
            cmd.Parameters.Add("TRACE", strace)
            cmd.ExecuteNonQuery()

            con.Close()
        Catch ex As Exception
            'facepalm
        End Try

    End Sub

    Private Sub _LogSQLAsync(sql As String, elapsed As Decimal, strace As String)
        ' Runs _LogSQL on a thread-pool thread and returns at once. The caller gets no result and
        ' no error, and queued rows may be written in any order.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub() _LogSQL(sql, elapsed, strace))
    End Sub

    Public Sub LogSQL(sql As String, tDB As Decimal, Optional tMyCode As Decimal = -1)
    End Sub


    Public Sub DebugLogAppendToFile(fn As String, line As String)
    End Sub

    ''' <summary>
    ''' Builds a multi-line report. It starts with the source and the build date. Only when the
    ''' exception's runtime type is exactly FbException does it add the entries of the Data
    ''' dictionary as key:value lines. It ends with ex.ToString, which carries the message, inner
    ''' exceptions and stack trace. A type derived from FbException would fail the GetType
    ''' comparison, so its Data would be left out.
    ''' </summary>
    Function ExceptionAsString(ex As Exception, bdate As Date, exsource As String) As String
        ' No culture is passed, so the month abbreviation comes from the current culture.
        Dim t1 = bdate.ToString("dd MMM yyyy HH:mm")
        ExceptionAsString = ""
        ExceptionAsString &= String.Format("Exception Source: {0}", exsource) & vbCrLf
        ExceptionAsString &= String.Format("Build Date: {0}", t1) & vbCrLf


        Dim efb As FbException
        If ex.GetType Is GetType(FbException) Then
            efb = ex
            If efb.Data.Keys.Count > 0 Then
                ExceptionAsString &= "Data" & vbCrLf
                For Each k In efb.Data.Keys
                    ExceptionAsString &= String.Format("{0}:{1}", k, efb.Data(k)) & vbCrLf
                Next
            End If

        End If

        ExceptionAsString &= ex.ToString

    End Function

    ''' <summary>
    ''' Strip illegal chars from filename
    ''' </summary>
    ''' <param name="sFileName"></param>
    ''' <returns></returns>
    ''' <remarks>Oxymoron ?</remarks>
    Public Function Name2Filename(sFileName As String) As String
        ' Collects the characters to drop: an exclamation mark and an apostrophe, in addition to
        ' the platform's invalid file-name and path characters. For example, "Q's report: v2?"
        ' becomes "Qs report v2" on Windows, where the colon and question mark are invalid.
        Dim invalidcharsx As New List(Of Char)
        invalidcharsx.Add("!")
        invalidcharsx.Add("'")
        For Each c In IO.Path.GetInvalidFileNameChars()
            invalidcharsx.Add(c)
        Next
        For Each c In IO.Path.GetInvalidPathChars()
            invalidcharsx.Add(c)
        Next
        For Each c In invalidcharsx
            ' Each unwanted character is first mapped to Chr(0), which is itself among the invalid
            ' characters. All Chr(0) are then removed in one pass.
            sFileName = sFileName.Replace(c, Chr(0))
        Next
        sFileName = sFileName.Replace(Chr(0), "")
        Return sFileName
    End Function

    ''' <summary>
    ''' Rounding by any custom offset.
    '''  Generalize from Math.Round to Math.Custom round by any number you want
    ''' </summary>
    ''' <param name="d"></param>
    ''' <param name="offset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RoundBy(d As Decimal, offset As Decimal) As Decimal
        ' A zero offset would divide by zero below, so the value is returned unchanged.
        If offset = 0 Then Return d


        '1 case special : offset 1
        '100, ca tombe juste.
        '100.1, alors tu veux le nb au dessus soit 101. 
        '100.7, alors tu veux le nb au dessus soit 101. 

        '1 Case normale : offset 0.05
        '103.22, alors tu veux 103.25
        '103.26, alors tu veux 103.3


        '1 autre case special offset 5
        '105, ca tombe juste.
        '108, alors 110. 
        '104, alors 105. 
        '101, alors 105. 

        'en gros tu dois connaitre le nb de decimales du offset, et ajuster en concequence. 


        Dim c2 As Integer
        ' c2 counts the decimal places of the offset's fractional part. For 0.05, d2 is 0.05 and
        ' -log10 is about 1.3, so c2 is 2. A whole offset such as 5 gives c2 = 1.
        Dim d2 As Decimal = Math.Abs(offset) - Math.Abs(Math.Truncate(offset))
        If d2 = 0 Then
            c2 = 1
        Else
            c2 = Math.Ceiling(-Math.Log(d2, 10))
        End If

        Dim rc As Decimal

        ' Works in units of the offset: d is divided by |offset|, rounded to c2+1 decimals, sent
        ' through ceiling or floor, then multiplied back. For 103.22 by 0.05, the quotient 2064.4
        ' rises to 2065, and 2065 × 0.05 gives 103.25. The rounding step keeps a quotient just
        ' above a whole number from being pushed up: with c2 = 1, 20.0001 rounds to 20.00 and
        ' stays 20 instead of ceiling to 21.
        rc = d / Math.Abs(offset)
        rc = System.Math.Round(rc, c2 + 1) ' important we are losing precision here

        ' The sign of the offset picks the direction. A positive offset moves up to the next
        ' multiple; a negative one moves down. For 108, the quotient is 21.6: offset 5 ceilings it
        ' to 22 and gives 110, while offset -5 floors it to 21 and gives 105.
        If offset > 0 Then
            rc = Math.Ceiling(rc)
        Else
            rc = Math.Floor(rc)
        End If

        RoundBy = rc * Math.Abs(offset)

    End Function


    ''' <summary>
    ''' Cuts off digits beyond the given count without rounding. With 2 digits, 3.14159 becomes
    ''' 314.159, which truncates to 314 and divides back to 3.14. Math.Pow returns a Double, so the
    ''' arithmetic runs in Double and the result is converted back to Decimal.
    ''' </summary>
    Public Function Trunc(ByVal d As Decimal, ByVal digits As Byte) As Decimal
        Trunc = Math.Truncate(d * Math.Pow(10, digits)) / Math.Pow(10, digits)
    End Function

    ''' <summary>
    ''' A fractional part of 0.005 or less snaps to the whole number by truncation; anything larger
    ''' is rounded to deca places, with halves away from zero. So 12.004 and 12.005 give 12, 12.006
    ''' gives 12.01, and 12.996 gives 13.00. The fraction is measured on the absolute value, so
    ''' -12.004 gives -12.
    ''' </summary>
    Public Function SmartRoundPreferRoundNumber(d As Decimal, Optional deca As Integer = 2) As Decimal
        Dim d2 As Decimal = Math.Abs(d) - Math.Abs(Math.Truncate(d))
        If d2 <= 0.005 Then
            d = (Math.Truncate(d))
        Else
            d = Math.Round(d, deca, MidpointRounding.AwayFromZero)
        End If

        Return d

    End Function

    Public Function SmartRound(d As Decimal, Optional deca As Integer = 2) As Decimal
        ' AwayFromZero makes 2.345 become 2.35, where Math.Round's default half-to-even mode would
        ' give 2.34.
        d = Math.Round(d, deca, MidpointRounding.AwayFromZero)
        Return d
    End Function


    ''' <summary>
    ''' Splits on every non-digit and joins the pieces, so all digits in the string are
    ''' concatenated: "A12-B34" gives 1234. Val returns a Double, and its implicit conversion to
    ''' Integer throws OverflowException when the digits exceed Integer range; that case returns 0.
    ''' Input with no digits also gives 0.
    ''' </summary>
    Public Function ExtractNumber(expr As String) As Integer
        Try
            Return Val(String.Join(Nothing, System.Text.RegularExpressions.Regex.Split(expr, "[^\d]")))
        Catch ex As OverflowException
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Accepts the whole string first if it parses as a Decimal under the current culture, so
    ''' "12.5" can keep its fraction. Otherwise all digits are concatenated as in ExtractNumber, so
    ''' "12 kg 5" gives 125. Any exception, including a digit run too long for Decimal, gives 0.
    ''' </summary>
    Public Function ExtractIntegerAsDecimal(expr As String) As Decimal
        Try
            Dim ddd As Decimal = 0
            If Decimal.TryParse(expr, ddd) Then Return ddd
            Return Val(String.Join(Nothing, System.Text.RegularExpressions.Regex.Split(expr, "[^\d]")))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for Nothing. Otherwise it first tries the whole string, then a second parse
    ''' of only its digits and dots, so "EUR 12.50" becomes "12.50". Both parses use the current
    ''' culture, so the dot is read the way that culture reads it. Several dots, as in "1.2.3", or
    ''' text without digits give Nothing.
    ''' </summary>
    Public Function TryExtractDecimal(expr As String) As Decimal?
        Try

            If expr Is Nothing Then Return Nothing

            Dim ddd As Decimal = 0
            If Decimal.TryParse(expr, ddd) Then Return ddd

            Dim sb As New StringBuilder
            For Each c In expr
                If Char.IsDigit(c) Then sb.Append(c)
                If c = ("."c) Then sb.Append(c)
            Next

            If Decimal.TryParse(sb.ToString, ddd) Then Return ddd
            Return Nothing
        Catch ex As Exception

            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes the piece after the last non-digit, which is not the same as the last run of digits.
    ''' "abc12" gives 12, but "12abc" and "v1.2 " give 0 because their final piece is empty. Empty
    ''' or Nothing input gives 0, as does a final digit run too large for Integer.
    ''' </summary>
    Public Function ExtractLastNumber(expr As String) As Integer

        If String.IsNullOrEmpty(expr) Then Return 0
        Dim bb = System.Text.RegularExpressions.Regex.Split(expr, "[^\d]")
        If bb.Length = 0 Then Return 0

        Array.Reverse(bb)
        Try
            Return Val(bb(0))
        Catch ex As OverflowException
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' Hashes the file's bytes as a stream and returns 32 lowercase hex characters through
    ''' ByteArrayToString. A missing file throws from the FileStream.
    ''' </summary>
    Public Function MD5CalcFile(filepath As String) As String
        'Open a filestream
        Using reader As New System.IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read)
            Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
                Dim hash() As Byte = md5.ComputeHash(reader)
                Return ByteArrayToString(hash)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Removes code points 0 through 32, which includes the space, so "a b" and "ab" give the same
    ''' hash. The result then follows MD5string and its encoding.
    ''' </summary>
    Public Function MD5stringIgnoreInvisible(s As String) As String
        ''delete invisible chars before calculating hash
        For c As Integer = 0 To 32
            s = s.Replace(Chr(c), "")
        Next

        Return MD5string(s)
    End Function

    ''' <summary>
    ''' Encodes with Encoding.Default, which on the .NET Framework is the system ANSI code page.
    ''' Non-ASCII text can therefore hash differently from MD5stringUTF8, and differently on
    ''' machines with other code pages. The output is 32 lowercase hex characters.
    ''' </summary>
    Public Function MD5string(s As String) As String
        'assert string does not contain invisible chars 

        Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim hash() As Byte
            hash = md5.ComputeHash(System.Text.Encoding.Default.GetBytes(s))
            Return ByteArrayToString(hash)
        End Using

    End Function

    ''' <summary>
    ''' UTF-8 bytes hashed with SHA-512, returned as 128 lowercase hex characters.
    ''' </summary>
    Public Function SHA512string(s As String) As String
        'assert string does not contain invisible chars 

        Using sha512 As New System.Security.Cryptography.SHA512Managed
            Dim hash() As Byte
            hash = sha512.ComputeHash(System.Text.UTF8Encoding.UTF8.GetBytes(s))
            Return ByteArrayToString(hash)
        End Using

    End Function

    ''' <summary>
    ''' UTF-8 bytes hashed with SHA-1, returned as 40 lowercase hex characters.
    ''' </summary>
    Public Function SHA1string(s As String) As String
        'assert string does not contain invisible chars 
        ' https://en.wikipedia.org/wiki/SHA-1
        Using shatx As New System.Security.Cryptography.SHA1Managed
            Dim hash() As Byte
            hash = shatx.ComputeHash(System.Text.UTF8Encoding.UTF8.GetBytes(s))
            Return ByteArrayToString(hash)
        End Using

    End Function

    ''' <summary>
    ''' Prefers the CNG-backed SHA-256 and falls back to the managed one when constructing it
    ''' throws; both give the same digest. The result comes from BitConverter with dashes removed,
    ''' so it is 64 uppercase hex characters, unlike the lowercase string hashes. The file is opened
    ''' with FileShare.Read and a 1 MB buffer, so other readers can keep it open during hashing.
    ''' </summary>
    Public Function SHA256File(fn As String) As String
        Dim strhash As String = ""
        Dim shatx As System.Security.Cryptography.SHA256
        Try
            shatx = New System.Security.Cryptography.SHA256Cng()
        Catch ex As Exception
            shatx = New System.Security.Cryptography.SHA256Managed()
        End Try


        Using shastream As New FileStream(fn, FileMode.Open, FileAccess.Read, FileShare.Read, 1024 * 1024)
            strhash = BitConverter.ToString(shatx.ComputeHash(shastream)).Replace("-", "")
        End Using
        ' shatx sits outside any Using, so it is disposed here by hand after the file stream has
        ' closed.
        shatx.Dispose()

        Return strhash

    End Function

    ''' <summary>
    ''' Same shape as SHA256File but with SHA-1: 40 uppercase hex characters. The case differs from
    ''' ByteArrayToString-based results, so comparisons with those need a case change.
    ''' </summary>
    Public Function SHA1File(fn As String) As String
        Dim strhash As String = ""

        Using shatx As New System.Security.Cryptography.SHA1Managed

            Using shastream As New FileStream(fn, FileMode.Open, FileAccess.Read)

                strhash = BitConverter.ToString(shatx.ComputeHash(shastream)).Replace("-", "")

            End Using
        End Using

        Return strhash

    End Function

    ''' <summary>
    ''' UTF-8 counterpart of MD5string. For plain ASCII text both give the same hash; for other text
    ''' they can differ.
    ''' </summary>
    Public Function MD5stringUTF8(s As String) As String
        'assert string does not contain invisible chars 

        Using md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
            Dim hash() As Byte
            hash = md5.ComputeHash(System.Text.UTF8Encoding.UTF8.GetBytes(s))
            Return ByteArrayToString(hash)
        End Using

    End Function
    ''' <summary>
    ''' Writes two uppercase hex digits per byte and lowercases the result at the end, so bytes 0x0A
    ''' and 0xFF become "0aff". An empty array gives an empty string.
    ''' </summary>
    Public Function ByteArrayToString(arrInput() As Byte) As String
        Dim sb As New StringBuilder(arrInput.Length * 2)
        For i As Integer = 0 To arrInput.Length - 1
            sb.Append(arrInput(i).ToString("X2"))
        Next
        Return sb.ToString.ToLower()
    End Function

    Public Function ByteArrayToBase64(arrInput() As Byte) As String
        Return Convert.ToBase64String(arrInput)
    End Function

    Public Function Base64ToByteArray(b64 As String) As Byte()
        Return Convert.FromBase64String(b64)
    End Function

    ' and this is just use to convert and remain compatible with unsalted passwords stored in database
    Public Function ByteArrayToStringB(arrInput() As Byte) As String
        ' Produces the same text as ByteArrayToString: BitConverter gives "0A-FF", and removing
        ' the dashes and lowercasing gives "0aff".
        Return BitConverter.ToString(arrInput).Replace("-", "").ToLower()
    End Function


    ''' <summary>
    ''' generate a random string
    ''' </summary>
    ''' <param name="length"></param>
    ''' <returns></returns>
    ''' <remarks>can be used for password salts</remarks>
    Function RandomString(Optional length As Integer = 16) As String
        'http://stackoverflow.com/questions/1344221/how-can-i-generate-random-alphanumeric-strings
        Dim rdm As System.Security.Cryptography.RandomNumberGenerator
        ' Uses one cryptographic random byte per output character and maps each byte into this
        ' 62-character alphabet with Mod. For example, byte 200 gives 200 mod 62 = 14, the letter
        ' O. A length of 0 gives an empty string.
        Const chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
        Dim stringChars(length - 1) As Char
        Dim randomBytes(length - 1) As Byte

        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(randomBytes)

            Dim i As Integer
            For i = 0 To stringChars.Length - 1
                Dim pos As Integer = randomBytes(i) Mod chars.Length
                stringChars(i) = chars(pos)
            Next 'i

        End Using

        Return New String(stringChars)

    End Function

    ''' <summary>
    ''' Salted PBKDF2 hash of a password, short enough for the 30-character employee password
    ''' column: "$" and the base64 of an 8-byte random salt followed by 13 bytes of the key
    ''' derived from the password and that salt (29 characters).
    ''' </summary>
    Function HashPassword(password As String) As String
        ' Eight salt bytes plus thirteen key bytes make 21 bytes, a multiple of three. The base64
        ' therefore has exactly 28 characters and no '=' padding, which is the shape
        ' IsPasswordHash checks for.
        Dim salt(7) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(salt)
        End Using
        Return "$" & Convert.ToBase64String(salt.Concat(DerivePasswordKey(password, salt)).ToArray)
    End Function

    Private Function DerivePasswordKey(password As String, salt As Byte()) As Byte()
        ' PBKDF2 through Rfc2898DeriveBytes, with 10000 iterations and its default HMAC-SHA1. A
        ' Nothing password is treated as an empty one, so hashing and checking agree. HashPassword
        ' and PasswordMatches must share this function, its iteration count and its key length, or
        ' stored hashes stop matching.
        Using kdf As New System.Security.Cryptography.Rfc2898DeriveBytes(If(password, ""), salt, 10000)
            Return kdf.GetBytes(13)
        End Using
    End Function

    ''' <summary>
    ''' True when the stored value is a hash made by HashPassword.
    ''' </summary>
    Function IsPasswordHash(stored As String) As Boolean
        ' Matches "$" followed by exactly 28 base64 characters. A plain-text password stored with
        ' that same shape would also be treated as a hash by PasswordMatches.
        Return stored IsNot Nothing AndAlso Regex.IsMatch(stored, "^\$[A-Za-z0-9+/]{28}$")
    End Function

    ''' <summary>
    ''' Checks a password against the stored value: a hash made by HashPassword, or a password
    ''' stored as text before passwords were hashed, compared as text (Nothing equals "").
    ''' </summary>
    Function PasswordMatches(stored As String, password As String) As Boolean
        ' Plain-text values are compared with VB string equality, which treats Nothing and "" as
        ' equal.
        If Not IsPasswordHash(stored) Then Return stored = password
        ' Skips the "$" and decodes the 21 bytes. The key is recomputed with the first 8 bytes as
        ' salt, and the remaining 13 bytes must equal it byte for byte.
        Dim saltAndKey = Convert.FromBase64String(stored.Substring(1))
        Return DerivePasswordKey(password, saltAndKey.Take(8).ToArray).SequenceEqual(saltAndKey.Skip(8))
    End Function

    Function GetSharedRandom() As Random
        'use instead of new randon for a equence to generate rom values from smae seedself
        Return _random
    End Function

    ''' <summary>
    ''' Created once when the module initializes. On the .NET Framework, Random instances created in
    ''' quick succession can share a clock-based seed and repeat values, and reusing this single
    ''' instance avoids that. Random is not thread-safe, so calls from several threads need outside
    ''' locking.
    ''' </summary>
    Private _random As New Random

    Public Function PickRandom(Of T)(lst As IList(Of T)) As T

        ' Next(0, Count) yields 0 through Count - 1, so every element can be picked. For an empty
        ' list, Next returns 0 and the Item call throws.
        Return lst.Item(GetSharedRandom.Next(0, lst.Count))

    End Function


    ''' <summary>
    ''' Generate UUID
    ''' </summary>
    ''' <returns></returns>
    Function UUID() As String
        ' A new GUID in its default dashed 36-character form, uppercased.
        Return Guid.NewGuid.ToString.ToUpper
    End Function

    Function Bool2Int(booler As Boolean) As Integer
        If booler Then
            Return 1
        Else
            Return 0
        End If
    End Function

    Function Int2Bool(bint As Integer) As Boolean
        ' Only 1 maps to True; any other value, including 2 or -1, gives False.
        If bint = 1 Then Return True
        Return False
    End Function

    Function Bool2YN(value As Boolean) As String
        If value Then
            Return "Y"
        Else
            Return "N"
        End If
    End Function

    ''' <summary>
    ''' Try to guess what our ipv4 address is locally
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function localip() As String
        Dim rc As String = "127.0.0.1"
        Dim rc2 As String = "127.0.0.1"
        For Each netif As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces
            Dim ip4properties As System.Net.NetworkInformation.IPInterfaceProperties = netif.GetIPProperties()
            For Each MyAddr In ip4properties.UnicastAddresses
                If MyAddr.Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                    rc = MyAddr.Address.ToString
                    If rc <> "127.0.0.1" Then
                        rc2 = rc
                    End If
                    Console.WriteLine(vbTab + "UniCast: {0}", rc)
                End If
            Next
        Next
        Return rc2
    End Function

    'Returns the serial number of a logical volume

    Function GetVolumeSerial(strDriveLetter As String) As String
        Dim disk As System.Management.ManagementObject
        ' An empty or Nothing letter falls back to drive C. VB treats Nothing = "" as True, so the
        ' first test already covers both cases. The letter becomes the WMI key "X:" for
        ' win32_logicaldisk, and any failure, such as a drive that does not exist, returns
        ' Nothing.
        If strDriveLetter = "" OrElse strDriveLetter Is Nothing Then strDriveLetter = "C"
        Try
            disk = New System.Management.ManagementObject( _
                    "win32_logicaldisk.deviceid=""" + strDriveLetter + ":""")
            disk.Get()
            Return disk.Item("VolumeSerialNumber").ToString()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Function GetDiskSerial() As String
        ' Makes two WMI passes. The first collects the DeviceIDs of disk drives whose MediaType
        ' mentions "fixed". The second concatenates, in enumeration order, the serial numbers of
        ' physical media whose Tag is one of those IDs. The concatenation is hashed with MD5string
        ' into 32 lowercase hex characters. Nothing is returned when no serial is found or WMI
        ' fails.
        Try
            Dim m_diskIDs As New List(Of String)
            Dim search As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
            Dim info As System.Management.ManagementObjectCollection = search.Get()

            For Each lun In info
                ' A drive whose MediaType is missing throws on ToString, and this inner Catch
                ' skips just that drive.
                Try
                    Dim mt = lun("MediaType").ToString.ToLowerInvariant
                    If mt.Contains("fixed") Then

                        m_diskIDs.Add(lun("DeviceID"))
                    End If
                Catch ex As Exception

                End Try

            Next

            Dim search2 As New System.Management.ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
            Dim info2 As System.Management.ManagementObjectCollection = search2.Get()
            Dim sb2 As New StringBuilder
            For Each mo2 In info2

                If m_diskIDs.Contains(mo2("Tag")) Then
                    Dim sno As String = mo2("SerialNumber")
                    If sno IsNot Nothing Then sb2.Append(sno)
                End If
            Next

            If sb2.Length = 0 Then Return Nothing
            'assert string does not contain invisible chars
            Dim cinfo = MD5string(sb2.ToString())

            Return cinfo
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the value of the named property from the first result object that has it, converted
    ''' to String. It returns Nothing when there are no results or no such property.
    ''' </summary>
    Private Function WMIQueryPropValFirst(qry As String, propname As String) As String
        Dim search As New System.Management.ManagementObjectSearcher(qry)
        Dim oReturnCollection As System.Management.ManagementObjectCollection = search.Get()

        For Each mbo As System.Management.ManagementBaseObject In oReturnCollection

            For Each pdat As System.Management.PropertyData In mbo.Properties
                If pdat.Name = propname Then
                    Return pdat.Value
                End If
            Next
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Diagnostic dump: for each result, prints its class path, every property as name:value, and
    ''' an 80-dash separator line.
    ''' </summary>
    Public Sub PrintWMIQuery(qry As String)
        Dim search As New System.Management.ManagementObjectSearcher(qry)
        Dim oReturnCollection As System.Management.ManagementObjectCollection = search.Get()

        For Each mbo As System.Management.ManagementBaseObject In oReturnCollection
            Console.WriteLine(mbo.ClassPath)
            For Each pdat As System.Management.PropertyData In mbo.Properties
                Console.WriteLine("{0}:{1}", pdat.Name, pdat.Value)
            Next
            Console.WriteLine(New String("-"c, 80))
        Next


    End Sub

    Public Function GetWindowsSystemDiskSerial() As String
        ' Chains two WMI associator queries starting from the drive letter of the Windows folder.
        ' The first goes from the logical disk to its partition's DeviceID; the second goes from
        ' that partition to its disk drive's SerialNumber. XML literals hold the query text so the
        ' braces and quotes need no escaping. Any failure returns Nothing.
        Try
            Dim winpath = System.Environment.GetFolderPath(Environment.SpecialFolder.Windows)
            Dim windir = winpath.Substring(0, 1)
            Dim qry As XElement
            Dim dirlet, deviceid, diskxx As String
            Dim serno As String
            ' The "0" in each template is the placeholder for the real value. Replace changes
            ' every "0" in the template, so the template text must contain no other zero.
            qry = <q>ASSOCIATORS OF {Win32_LogicalDisk.DeviceID="0:"} WHERE AssocClass=Win32_LogicalDiskToPartition</q>
            dirlet = qry.Value.Replace("0", windir)
            deviceid = WMIQueryPropValFirst(dirlet, "DeviceID")
            qry = <q>ASSOCIATORS OF {Win32_DiskPartition.DeviceID="0"} WHERE AssocClass=Win32_DiskDriveToDiskPartition</q>
            diskxx = qry.Value.Replace("0", deviceid)
            serno = WMIQueryPropValFirst(diskxx, "SerialNumber")
            Return serno
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes the MacAddress of the first adapter configuration with IPEnabled set and strips its
    ''' colons, disposing each WMI object along the way. It returns an empty string when no adapter
    ''' qualifies.
    ''' </summary>
    Private Function GetMACAddress() As String
        Dim mc As New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As System.Management.ManagementObjectCollection = mc.GetInstances()
        Dim MacAddress As [String] = [String].Empty
        For Each mo As System.Management.ManagementObject In moc

            If MacAddress = [String].Empty Then
                If CBool(mo("IPEnabled")) Then
                    MacAddress = mo("MacAddress").ToString()
                End If
            End If
            mo.Dispose()
        Next

        MacAddress = MacAddress.Replace(":", "")
        Return MacAddress
    End Function

    ''' <summary>
    ''' Returns the physical address of the first non-loopback interface, in GetAllNetworkInterfaces
    ''' order, that has at least one IPv4 unicast address. PhysicalAddress.ToString gives the hex
    ''' digits without separators. An empty string means no interface qualified.
    ''' </summary>
    Public Function GetMacAddressFast() As String
        Dim MacAddress As [String] = [String].Empty
        For Each nic As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            Dim nicprops = nic.GetIPProperties()

            If nic.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Loopback Then Continue For
            Dim ip4able = False
            For Each ippa As Net.NetworkInformation.IPAddressInformation In nicprops.UnicastAddresses
                If ippa.Address.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then Continue For
                Dim pad = nic.GetPhysicalAddress
                MacAddress = pad.ToString
                Return MacAddress
            Next
        Next

        Return MacAddress

    End Function

    ''' <summary>
    ''' Works like GetMacAddressFast but keeps going. An address is added once per IPv4 unicast
    ''' address, so an interface with two IPv4 addresses appears twice in the list.
    ''' </summary>
    Public Function GetMacAddressMultipleFast() As List(Of String)
        Dim MacAddress As [String] = [String].Empty
        GetMacAddressMultipleFast = New List(Of String)
        For Each nic As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            Dim nicprops = nic.GetIPProperties()

            If nic.NetworkInterfaceType = Net.NetworkInformation.NetworkInterfaceType.Loopback Then Continue For
            Dim ip4able = False
            For Each ippa As Net.NetworkInformation.IPAddressInformation In nicprops.UnicastAddresses
                If ippa.Address.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then Continue For
                Dim pad = nic.GetPhysicalAddress
                GetMacAddressMultipleFast.Add(pad.ToString)
            Next
        Next

        Return GetMacAddressMultipleFast

    End Function

    ''' <summary>
    ''' Returns the ProcessorId of the first processor returned; later processors are visited but
    ''' ignored. Any error, including a processor without a ProcessorId, gives Nothing.
    ''' </summary>
    Public Function GetCPUId() As String
        Try
            Dim cpuinfo As String = [String].Empty
            Dim temp As String = [String].Empty
            Dim mc As New System.Management.ManagementClass("Win32_Processor")
            Dim moc As System.Management.ManagementObjectCollection = mc.GetInstances()
            For Each mo As System.Management.ManagementObject In moc
                If cpuinfo = [String].Empty Then
                    ' only return cpuInfo from first CPU
                    cpuinfo = mo.Properties("ProcessorId").Value.ToString()
                End If
            Next
            Return cpuinfo
        Catch
            Return Nothing
        End Try



    End Function

    ''' <summary>
    ''' Same pattern as GetCPUId, but reads the processor's Name.
    ''' </summary>
    Public Function GetCPUName() As String
        Try
            Dim cpuinfo As String = [String].Empty
            Dim temp As String = [String].Empty
            Dim mc As New System.Management.ManagementClass("Win32_Processor")
            Dim moc As System.Management.ManagementObjectCollection = mc.GetInstances()
            For Each mo As System.Management.ManagementObject In moc

                If cpuinfo = [String].Empty Then
                    ' only return cpuInfo from first CPU
                    cpuinfo = mo.Properties("Name").Value.ToString()
                End If
            Next
            Return cpuinfo
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Members are declared in the order of the native WTS_INFO_CLASS values and are passed to
    ''' Wtsapi32 by numeric value. Inserting or reordering members would query a different class.
    ''' </summary>
    Public Enum WTS_INFO_CLASS
        WTSInitialProgram
        WTSApplicationName
        WTSWorkingDirectory
        WTSOEMId
        WTSSessionId
        WTSUserName
        WTSWinStationName
        WTSDomainName
        WTSConnectState
        WTSClientBuildNumber
        WTSClientName
        WTSClientDirectory
        WTSClientProductId
        WTSClientHardwareId
        WTSClientAddress
        WTSClientDisplay
        WTSClientProtocolType
    End Enum
    ''' <summary>
    ''' Declared without ExactSpelling and with the default ANSI character set, so the ANSI entry
    ''' point is bound. The buffer then holds an ANSI string, which matches the PtrToStringAnsi
    ''' calls.
    ''' </summary>
    <DllImport("Wtsapi32.dll")>
    Private Function WTSQuerySessionInformation(ByVal hServer As IntPtr, ByVal sessionId As Integer, ByVal wtsInfoClass As WTS_INFO_CLASS, ByRef ppBuffer As IntPtr, ByRef pBytesReturned As UInteger) As Boolean : End Function

    ''' <summary>
    ''' Frees buffers returned by WTSQuerySessionInformation; each query releases its buffer in its
    ''' own Finally.
    ''' </summary>
    <DllImport("Wtsapi32.dll", ExactSpelling:=True)>
    Private Sub WTSFreeMemory(ByVal memory As IntPtr) : End Sub

    Private Function GetTerminalServerUnique() As String
        ' Queries the current session (server handle IntPtr.Zero, session -1) twice, once for the
        ' client name and once for the user name. It returns "TS-<client name>-<user name>" in
        ' upper case. The variable clientAddress holds the client name.
        Dim buffer As IntPtr = IntPtr.Zero
        Dim strLen As UInteger
        Dim clientName As String = String.Empty
        Dim clientAddress As String = ""
        Dim userName As String = ""
        Try
            WTSQuerySessionInformation(IntPtr.Zero, -1, WTS_INFO_CLASS.WTSClientName, buffer, strLen)
            clientName = Marshal.PtrToStringAnsi(buffer)
            clientAddress = clientName
        Finally
            ' The buffer is reset to zero after freeing, so the second query starts from a clean
            ' pointer and the same memory is not freed twice.
            WTSFreeMemory(buffer)
            buffer = IntPtr.Zero
        End Try
        Try
            WTSQuerySessionInformation(IntPtr.Zero, -1, WTS_INFO_CLASS.WTSUserName, buffer, strLen)
            clientName = Marshal.PtrToStringAnsi(buffer)
            userName = clientName
        Finally
            WTSFreeMemory(buffer)
            buffer = IntPtr.Zero
        End Try
        Return String.Format("TS-{0}-{1}", clientAddress, userName).ToUpperInvariant

    End Function

    ''' <summary>
    ''' Generate Unique Hardware ID
    ''' </summary>
    ''' <returns></returns>
    Function uniqueHardwareID() As String

        ' Returns the first non-empty identifier from a fixed order: hashed disk serials, the
        ' first IPv4 interface MAC, processor ID, computer name, local IPv4 address. The result
        ' does not record which source it came from. The same machine can therefore get a
        ' different ID when an earlier source starts or stops answering, for example when disk
        ' serials become readable.
        Dim rc As String = [String].Empty

        rc = GetDiskSerial()
        If (Not String.IsNullOrEmpty(rc)) Then Return rc

        rc = GetMacAddressFast()
        If (Not String.IsNullOrEmpty(rc)) Then Return rc

        rc = GetCPUId()
        If (Not String.IsNullOrEmpty(rc)) Then Return rc

        rc = My.Computer.Name
        If (Not String.IsNullOrEmpty(rc)) Then Return rc

        rc = localip()
        If (Not String.IsNullOrEmpty(rc)) Then Return rc

        Return "<No Unique Machine ID>"

    End Function


    ''' <summary>
    ''' Get the Product ID from the registry
    ''' </summary>
    ''' <returns>A string representing the product ID or NULL if not found</returns>
    ''' <remarks></remarks>
    Function GetWindowsProductID() As String
        Try
            Dim strProductID As String = String.Empty
            Dim strRegPath As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
            Dim rk As Microsoft.Win32.RegistryKey = Nothing
            ' On a 64-bit OS the 64-bit registry view is opened explicitly, so a 32-bit process
            ' reads the native key rather than the redirected WOW6432Node copy. A missing
            ' ProductId value gives an empty string, while any exception, such as a missing
            ' subkey, gives Nothing.
            If Environment.Is64BitOperatingSystem Then
                rk = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            Else
                rk = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Default)
            End If

            Dim rkSub As Microsoft.Win32.RegistryKey = rk.OpenSubKey(strRegPath)
            Dim ob As Object = rkSub.GetValue("ProductId")
            If (ob IsNot Nothing) Then
                strProductID = ob.ToString()
            End If
            rkSub = Nothing
            ob = Nothing
            Return strProductID
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Get the Motherboard ID
    ''' </summary>
    ''' <returns>The MotherboardID as a string or NULL</returns>
    Function GetMotherboardID() As String
        ' Reads the UUID of the first Win32_ComputerSystemProduct instance only. It returns an
        ' empty string when WMI returns none and Nothing on error.
        Try
            Dim serial As String = String.Empty
            Dim mc As New System.Management.ManagementClass("Win32_ComputerSystemProduct")
            Dim moc As System.Management.ManagementObjectCollection = mc.GetInstances()
            For Each mo As System.Management.ManagementObject In moc
                serial = mo.Properties("UUID").Value.ToString()
                Exit For
            Next
            Return serial
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Generate Unique Hardware ID for computer which is very stable.
    ''' </summary>
    ''' <returns></returns>
    Private _uniqueHardwareID3Stable As String = Nothing
    ''' <summary>
    ''' Concatenates the non-empty results of the processor ID, motherboard UUID, Windows product ID
    ''' and system disk serial, in that order. The UTF-8 text is hashed with SHA-1, and the result
    ''' is "ID3S_" plus 40 uppercase hex characters. After the first call the value is cached in
    ''' _uniqueHardwareID3Stable for the life of the process. If every source is empty, the hash of
    ''' the empty string is still returned. A change in any one source yields a different ID.
    ''' </summary>
    Function uniqueHardwareID3Stable() As String
        'changing harddriveid will create a new "computer"
        If _uniqueHardwareID3Stable IsNot Nothing Then Return _uniqueHardwareID3Stable
        Dim rc As String = [String].Empty
        Dim sb As New StringBuilder
        rc = GetCPUId()
        If (Not String.IsNullOrEmpty(rc)) Then sb.Append(rc) ' msdn says 16 numbers

        rc = GetMotherboardID()
        If (Not String.IsNullOrEmpty(rc)) Then sb.Append(rc) ' arbitrary ?

        rc = GetWindowsProductID()
        If (Not String.IsNullOrEmpty(rc)) Then sb.Append(rc) ' arbitrary ? in practice set when windows is installed anyhow.

        rc = GetWindowsSystemDiskSerial()
        If (Not String.IsNullOrEmpty(rc)) Then sb.Append(rc) ' some 8char string 
        ' If there is ever a collision between 2 ID3 Stable, so we will investigate
        Using shatx As New System.Security.Cryptography.SHA1CryptoServiceProvider
            Dim hash() As Byte
            hash = shatx.ComputeHash(System.Text.UTF8Encoding.UTF8.GetBytes(sb.ToString()))
            Dim strhash As String = ByteArrayToString(hash)
            strhash = "ID3S_" + strhash.ToUpper
            _uniqueHardwareID3Stable = strhash
            Return strhash
        End Using


    End Function


    ''' <summary>
    ''' In a terminal-server session, returns GetTerminalServerUnique's string, which always starts
    ''' with "TS-" and so passes the empty check. Otherwise it returns the local computer name.
    ''' </summary>
    Function ClientMachineName() As String
        'user tryto get an unique ID for client, but if multiple cxoners to same server, that wont work, as the server itself will register as a single client on all connections
        'in such case, we will return client name in stead.
        Dim rc As String = [String].Empty
        'if instance server is runsing from same location, then we will need to get a SQL sort of PID 
        If System.Windows.Forms.SystemInformation.TerminalServerSession Then
            rc = GetTerminalServerUnique()
            If (Not String.IsNullOrEmpty(rc)) Then Return rc
        End If

        'buildinstance will get the unique ID from serverID.dat, and install it on client workstation
        'serverid.dat will only identify the computer. so if connecting from check ID will be the PC one, and not the one form serverid.dat.
        'but client workstation settings server address is the same as serverid.dat, so we do not need m,ore precision here
        Return My.Computer.Name


    End Function
    ''' <summary>
    ''' Same as uniquehardawareID, but returns name of clientmachine in case of TerminalServer SEssion
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function uniqueClientMachineID() As String

        'user tryto get an unique ID for client, but if multiple cxoners to same server, that wont work, as the server itself will register as a single client on all connections
        'in such case, we will return client name in stead.
        Dim rc As String = [String].Empty
        'if instance server is runsing from same location, then we will need to get a SQL sort of PID 
        If System.Windows.Forms.SystemInformation.TerminalServerSession Then
            rc = GetTerminalServerUnique()
            If (Not String.IsNullOrEmpty(rc)) Then Return rc
        End If

        ' Outside a terminal-server session, the fallback chain of uniqueHardwareID decides the
        ' ID.
        Return uniqueHardwareID()
    End Function

    Public Function getByteArrayFromImage(ByRef img As Image) As Byte()
        ' Saves the image in its own RawFormat when it has one. It falls back to PNG when the
        ' format is missing or saving in it throws, for example when no encoder exists for that
        ' format. Nothing in gives Nothing out.
        If img Is Nothing Then Return Nothing
        Using mstream As New System.IO.MemoryStream()
            'unsupported pixel format for saving ?
            If img.RawFormat Is Nothing Then
                img.Save(mstream, Imaging.ImageFormat.Png)
            Else
                Try
                    img.Save(mstream, img.RawFormat)
                Catch ex As Exception
                    img.Save(mstream, Imaging.ImageFormat.Png)
                End Try
            End If

            Return mstream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole file into one array, sizing the read from FileInfo.Length.
    ''' BinaryReader.ReadBytes takes an Integer count, so the file must be smaller than 2 GB.
    ''' </summary>
    Public Function getByteArrayFromFile(fn As String) As Byte()
        'http://stackoverflow.com/questions/26282712/saving-local-file-to-database-field-with-vb-net
        Dim myByteArray As Byte() = Nothing
        Using myFileStream As New FileStream(fn, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using myBinaryReader As New BinaryReader(myFileStream)
                Dim fi As New System.IO.FileInfo(fn)
                Dim myFileLength As Long = fi.Length
                myByteArray = myBinaryReader.ReadBytes(myFileLength)
            End Using
        End Using
        Return myByteArray

    End Function

    Public Function ImageFromByteArray(ByRef bits As Byte()) As Image
        ' GDI+ needs the source stream to stay open for the image's whole lifetime. The stream is
        ' therefore left open on success and closed only when FromStream throws, before the
        ' exception is rethrown.
        Dim ms = New IO.MemoryStream(bits)
        Try
            Return Image.FromStream(ms)
        Catch ex As Exception
            ms.Close()
            ms.Dispose()
            Throw
        End Try
    End Function

    Public Function PercentageChange(oldvalue As Decimal, newvalue As Decimal) As Decimal

        ' From a zero base, any non-zero new value counts as 100, even a negative one. Otherwise
        ' the change is rounded to a whole percent with Math.Round's default half-to-even mode.
        ' For example, 80 to 100 gives 25, 200 to 201 gives 0.5, which rounds to 0, and 200 to 203
        ' gives 1.5, which rounds to 2.
        PercentageChange = 0
        If (oldvalue = 0) Then
            If (newvalue = 0) Then
                PercentageChange = 0
            Else
                PercentageChange = 100
            End If
        Else
            PercentageChange = Math.Round((newvalue - oldvalue) / oldvalue * 100)
        End If

    End Function

    ''' <summary>
    ''' VB's / always divides in floating point, so 1 of 3 gives 33.33… rather than 0. A zero total
    ''' gives 0.
    ''' </summary>
    Public Function PercentageOfTotal(idx As Integer, icount As Integer) As Double
        If icount = 0 Then
            Return 0
        End If
        Return idx / icount * 100
    End Function

    ''' <summary>
    ''' Divides in Decimal first and converts to Double afterwards; a zero total gives 0.
    ''' </summary>
    Public Function PercentageOfTotal(idx As Decimal, icount As Decimal) As Double
        If icount = 0 Then
            Return 0
        End If
        Return CDbl(idx / icount) * 100
    End Function


    ''' <summary>
    ''' Weighted root of the squared channels, with weights 0.299, 0.587 and 0.114 that sum to 1.
    ''' White gives 255, black gives 0, and pure red gives sqrt(255 × 255 × 0.299), about 139. Alpha
    ''' is ignored.
    ''' </summary>
    Public Function PerceivedBrightness(c As System.Drawing.Color) As Integer
        Dim r As Double = Convert.ToDouble(c.R)
        Dim g As Double = Convert.ToDouble(c.G)
        Dim b As Double = Convert.ToDouble(c.B)
        Return CInt(Math.Sqrt(r * r * 0.299 + g * g * 0.587 + b * b * 0.114))
    End Function


    Public Function dateonly(d As Date) As DateTime
        Return d.Date
    End Function

    Public Function DateMin(d1 As Date, d2 As Date) As Date
        If d1 > d2 Then Return d2
        Return d1
    End Function

    Public Function DateMax(d1 As Date, d2 As Date) As Date
        If d1 < d2 Then Return d2
        Return d1
    End Function

    ''' <summary>
    ''' Date to yyyy/mm/dd 
    ''' </summary>
    ''' <param name="td"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function date2string_excel(td As Date) As String
        ' The invariant culture keeps "/" literal. Under the current culture, "/" in a format
        ' string is replaced by that culture's date separator.
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Return td.ToString("yyyy/MM/dd", cultureInfo)
    End Function

    Public Function string2date_excel(s As String) As Date

        Try
            Dim vb As Long
            ' A whole number is read as an OLE Automation day serial, the form in which
            ' spreadsheets store dates. An eight-digit yyyyMMdd string also parses as a Long, but
            ' it lies beyond the largest serial FromOADate accepts. FromOADate then throws, the
            ' Catch swallows the exception, and the yyyyMMdd parse below handles the string.
            If Long.TryParse(s, vb) Then Return DateTime.FromOADate(vb)
        Catch ex As Exception
            'facepalm
        End Try

        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim d As DateTime

        If Date.TryParseExact(s, "yyyy/MM/dd", cultureInfo, DateTimeStyles.None, d) Then Return d
        If Date.TryParseExact(s, "yyyy-MM-dd", cultureInfo, DateTimeStyles.None, d) Then Return d
        If Date.TryParseExact(s, "yyyyMMdd", cultureInfo, DateTimeStyles.None, d) Then Return d

        Throw New Exception(String.Format("Date({0}) not in supported format", s))
    End Function

    Public Function date2string(td As Date) As String
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Return td.ToString("dd-MM-yyyy", cultureInfo)
    End Function

    ''' <summary>
    ''' Exact inverse of date2string. Any other layout, such as a one-digit day, throws
    ''' FormatException.
    ''' </summary>
    Public Function string2date(s As String) As Date
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Return DateTime.ParseExact(s, "dd-MM-yyyy", cultureInfo)
    End Function

    Public Function string2sqlstring(s As String) As String
        ' Doubles each single quote and wraps the text in quotes, so it's becomes 'it''s'.
        Return String.Format("'{0}'", s.Replace("'", "''"))
    End Function

    Function string2decimal(s As String) As Decimal
        ' Invariant culture: the dot is the decimal point and commas are group separators, so
        ' "1,000.5" parses. Bad input throws.
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Return Decimal.Parse(s, cultureInfo)
    End Function


    Public Function datetime2string(td As Date) As String
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Return td.ToString("dd-MM-yyyy HH:mm", cultureInfo)
    End Function


    Public Function datetime2humanestring(td As Date) As String
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Return td.ToString("dd MMM yyyy hh:mm ttt", cultureInfo)
    End Function


    ''' <summary>
    ''' Returns a quoted 'yyyy-MM-dd HH:mm' literal for embedding in SQL text; seconds are dropped.
    ''' </summary>
    Public Function datetime2dbdatestring(td As Date) As String
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim s1 = td.ToString("yyyy-MM-dd HH:mm", cultureInfo)
        'http://www.firebirdfaq.org/faq132/
        Return String.Format("'{0}'", s1)
    End Function

    Public Function datetimeEndOfDay(td As Date) As DateTime
        ' Returns the last whole second of the day. A time with a fraction of a second past
        ' 23:59:59 compares greater, so a range check with <= misses it.
        Return New DateTime(td.Year, td.Month, td.Day, 23, 59, 59)
    End Function

    Public Function datetimeBeginOfDay(td As Date) As DateTime
        Return New DateTime(td.Year, td.Month, td.Day, 0, 0, 0)
    End Function

    Public Function datetimeDiscardSeconds(td As Date) As DateTime
        ' Milliseconds are dropped too, since they are not passed to the constructor.
        Return New DateTime(td.Year, td.Month, td.Day, td.Hour, td.Minute, 0)
    End Function

    Public Function string2datetime(s As String) As Date
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Return DateTime.ParseExact(s, "dd-MM-yyyy HH:mm", cultureInfo)
    End Function

    ''' <summary>
    ''' Built from the plain numbers without padding, so month 3 and day 5 give 'yyyy-3-5'. The time
    ''' of day is ignored.
    ''' </summary>
    Public Function date2dbdatestring(td As Date) As String
        'http://www.firebirdfaq.org/faq132/
        Return String.Format("'{2}-{1}-{0}'", td.Day, td.Month, td.Year)
    End Function


    ReadOnly Property SortableDateFormat As String
        Get
            Return "yyyy-MM-dd"
        End Get
    End Property
    ReadOnly Property MediumStringDateFormat As String
        Get
            Return "dd MMM yyyy"
        End Get
    End Property
    Public Function date2mediumstring(td As Date?) As String
        If Not td.HasValue Then Return String.Empty
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Return td.Value.ToString("dd MMM yyyy", cultureInfo)
    End Function

    Public Function DateFirstDayOfMonth(dt As Date) As Date
        Return New Date(dt.Year, dt.Month, 1)
    End Function

    Public Function NextDayOfWeek(dt As Date, dow As DayOfWeek) As Date
        ' Returns dt itself when it already falls on dow; otherwise it steps forward one day at a
        ' time, at most six days. The time of day is kept.
        If dt.DayOfWeek = dow Then Return dt
        Do While (dt.DayOfWeek <> dow)
            dt = dt.AddDays(1)
            If dt.DayOfWeek = dow Then
                Return dt
            End If

        Loop
    End Function


    Public Function DateLastDayOfMonth(dt As Date) As Date
        ' DateSerial rolls month 13 into January of the following year, so December needs no
        ' special case. One day is then subtracted from the first of the next month. The result is
        ' at midnight, whatever time dt had.
        Dim rd As Date = DateSerial(dt.Year, dt.Month + 1, 1)
        Dim timeAdjuster As New TimeSpan(1, 0, 0, 0)
        rd = rd.Subtract(timeAdjuster)
        Return rd
    End Function

    Public Function DateDiffInMonths(dFrom As Date, dTo As Date) As Integer
        ' Counts calendar month boundaries and ignores days. From the last day of one month to the
        ' first of the next gives 1, and from month 11 of one year to month 2 of the next gives 12
        ' + (2 - 11) = 3. The result is negative when dTo is earlier.
        Dim dYears = New Decimal(dTo.Year - dFrom.Year)
        Dim dMonths = New Decimal(dTo.Month - dFrom.Month)
        Dim ResultMonths As Decimal = dYears * 12 + dMonths
        Return Convert.ToInt32(ResultMonths)
    End Function

    Public Function DateFirstDayOfWeek(dt As Date, Optional WeekStartDay As DayOfWeek = DayOfWeek.Monday) As Date
        ' The week start is read from the current thread culture's FirstDayOfWeek. The day
        ' difference is wrapped into 0..6: with a Monday-start culture, a Sunday gives 0 - 1 = -1,
        ' plus 7 is 6, so six days are subtracted to reach Monday. The time part is dropped.
        Dim culture = System.Threading.Thread.CurrentThread.CurrentCulture
        Dim WkStartDay = culture.DateTimeFormat.FirstDayOfWeek
        'found on the web too, looks convoluted
        Dim diff As Integer = dt.DayOfWeek - WkStartDay
        If diff < 0 Then diff += 7
        Return dt.AddDays(-diff).Date
    End Function

    Public Function DateLastDayOfWeek(dt As Date, Optional WeekStartDay As DayOfWeek = DayOfWeek.Monday) As Date
        ' Six days after DateFirstDayOfWeek, at midnight, so it uses the same culture-based week
        ' start.
        Return DateFirstDayOfWeek(dt).AddDays(6)
    End Function

    Public Function DateFirstHourOfDay(dt As Date) As Date
        Return New Date(dt.Year, dt.Month, dt.Day, 0, 0, 0)
    End Function

    Public Function DateLastHourOfDay(dt As Date) As Date 'Will only work with vsdb , having one null second 
        Return New Date(dt.Year, dt.Month, dt.Day, 23, 59, 59)
    End Function

    Public Function isValidEmail(eml As String) As Boolean
        If String.IsNullOrEmpty(eml) Then Return False

        If eml <> eml.Trim() Then Return False

        Dim emailExpression As Regex = New Regex("\S+@\S+\.\S+")
        Dim emailMatch = emailExpression.IsMatch(eml)
        If emailMatch = False Then Return False

        Try
            Dim tmp As New MailAddress(eml)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    'This will need more assert in the future but will be used where needed
    'For example, the address mode has didderent type of cellphones, they should not be used in some contexts, although theyre all convertible to actual cell no ? 
    Public Function isValidCellphoneNumber(cellno As String) As Boolean
        If String.IsNullOrEmpty(cellno) Then Return False
        Return True
    End Function

    Public Function coalesce(Of T As Structure)(ParamArray posvals() As Nullable(Of T)) As T
        ' Returns the first argument that has a value. When none does, Nothing converts to the
        ' default of T, such as 0 for Integer, so a caller cannot tell all-empty from a real zero.
        For Each p In posvals
            If p.HasValue AndAlso Not p.Equals(DBNull.Value) Then Return p.Value
        Next
        Return Nothing
    End Function
    Public Function coalesce(ParamArray posvals() As String) As String
        ' With one or three or more strings, returns String.Empty when all are Nothing. Exactly
        ' two strings select the two-argument overload below, which returns Nothing instead. An
        ' empty string counts as a value here.
        For Each p In posvals
            If p IsNot Nothing AndAlso Not p.Equals(DBNull.Value) Then Return p
        Next
        Return String.Empty
    End Function
    Public Function coalesceJoin(seperator As String, ParamArray posvals() As Object) As String
        Dim lst As New List(Of String)
        ' Skips Nothing and DBNull but keeps empty strings, so joining "a", "", Nothing, "b" with
        ' ", " gives "a, , b". Each kept value is converted to String implicitly.
        For Each p In posvals
            If p IsNot Nothing AndAlso Not p.Equals(DBNull.Value) Then lst.Add(p)
        Next
        Return String.Join(seperator, lst.ToArray())
    End Function
    Public Function coalesce(a As Object, b As Object) As Object
        ' Treats DBNull like Nothing, which suits values read from data rows. Returns Nothing when
        ' both are empty.
        If a IsNot Nothing AndAlso a IsNot DBNull.Value Then Return a
        If b IsNot Nothing AndAlso b IsNot DBNull.Value Then Return b
        Return Nothing
    End Function

    Public Function coalesce(a As String, b As String) As String
        If a IsNot Nothing AndAlso a IsNot DBNull.Value Then Return a
        If b IsNot Nothing AndAlso b IsNot DBNull.Value Then Return b
        Return Nothing
    End Function

    ''' <summary>
    ''' Return the first string from posval which is neither empty not white space
    ''' </summary>
    ''' <param name="posvals"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function coalesceEmpty(ParamArray posvals() As Object) As String
        ' Skips Nothing, empty and whitespace-only values. Returns Nothing rather than an empty
        ' string when no value is left.
        For Each p In posvals
            If Not String.IsNullOrWhiteSpace(p) Then Return p
        Next
        Return Nothing
    End Function

    Function coalesceDecimal(ParamArray posvals() As Object) As Decimal
        Dim rc As Decimal
        ' Returns the first argument that parses as a Decimal under the current culture, so "",
        ' "x", "7" gives 7. When none parses it returns 0, which looks the same as a real zero.
        For Each p In posvals
            If Decimal.TryParse(p, rc) Then
                Return rc
            End If
        Next
        Return 0
    End Function

    Function coalesceNonZero(ParamArray posvals() As Integer) As Integer
        ' For example, 0, 0, 3, 4 gives 3. The value 0 also serves as the all-zero result.
        For Each p In posvals
            If p <> 0 Then Return p
        Next
        Return 0
    End Function

    Function coalesceNonZeroDecimal(ParamArray posvals() As Decimal) As Decimal
        For Each p In posvals
            If p <> 0 Then Return p
        Next
        Return 0
    End Function


    Sub SetSecurityProtocolToNewest()
        Try
            Try
                ' Setting SecurityProtocol throws when a requested flag is not supported, so each
                ' Catch retries with a smaller set, ending with Tls alone. The setting is
                ' process-wide.
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12 Or Net.SecurityProtocolType.Tls13
            Catch ex As Exception
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls Or Net.SecurityProtocolType.Tls11 Or Net.SecurityProtocolType.Tls12
                'facepalm
            End Try
        Catch ex As Exception
            Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls
        End Try

    End Sub
    ''' <summary>
    ''' Get a WebPage returning as string 
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <param name="timeout_seconds"></param>
    ''' <param name="etag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWebPageAsString(uri As String, Optional timeout_seconds As Nullable(Of Integer) = Nothing, Optional etag As String = Nothing, Optional retriesleft As Integer = 0) As String
        ' Runs on every request, so the process-wide protocol setting is applied again each time.
        SetSecurityProtocolToNewest()

        Dim rwq As HttpWebRequest = HttpWebRequest.Create(uri)

        ' Timeouts arrive in seconds and are converted to milliseconds, both for the whole request
        ' and for each read or write. Without a value, the HttpWebRequest defaults stay in place.
        If (timeout_seconds.HasValue()) Then
            'prevent deadlock with non-critical service calls:  set a ReadWrite timeout on the StreamRequest,
            rwq.Timeout = timeout_seconds * 1000
            rwq.ReadWriteTimeout = timeout_seconds * 1000
        End If

        ' An ETag is sent as If-None-Match. HttpWebRequest reports a 304 Not Modified reply as a
        ' WebException, so that case reaches the Catch below and is retried or rethrown like any
        ' other error.
        If etag IsNot Nothing Then
            rwq.Headers("If-None-Match") = etag
        End If

        ' NoCacheNoStore bypasses the local cache for both reading and storing. Setting the proxy
        ' to Nothing skips proxy detection.
        Dim rqCachePolicy As System.Net.Cache.HttpRequestCachePolicy = New System.Net.Cache.HttpRequestCachePolicy(System.Net.Cache.HttpRequestCacheLevel.NoCacheNoStore)
        rwq.CachePolicy = rqCachePolicy
        rwq.Proxy = Nothing 'dont want a dns lookup check 
        Dim responseContent As String

        Try
            Using httpRes As System.Net.HttpWebResponse = rwq.GetResponse()
                Using resStream As System.IO.Stream = httpRes.GetResponseStream()
                    ' StreamReader decodes the body as UTF-8 unless it starts with a byte-order
                    ' mark; the charset in the response headers is not consulted.
                    Dim reader As New System.IO.StreamReader(resStream)

                    responseContent = reader.ReadToEnd()

                    reader.Close()
                    resStream.Close()
                    httpRes.Close()
                End Using
            End Using
            Return responseContent

        Catch ex As Exception
            ' Each failure retries at once with one fewer retry, so retriesleft = 2 allows up to
            ' three attempts in total. The last failure is rethrown.
            If retriesleft > 0 Then
                Return GetWebPageAsString(uri, timeout_seconds, etag, retriesleft - 1)
            Else
                Throw
            End If
        End Try
    End Function

    Public Sub WebPostAsync(url As String, content As String)
        ' Starts the POST and returns without waiting, so no response or error comes back to the
        ' caller. Expect100Continue is turned off process-wide, so the body is sent without first
        ' waiting for a 100 Continue reply.
        ServicePointManager.Expect100Continue = False
        Using client = New WebClient()
            client.Proxy = Nothing
            client.Headers("Content-Type") = "application/belbetra"
            client.UploadStringAsync(New Uri(url), "POST", content)
        End Using
    End Sub

    Public Function encodeAsUTF8(str As String) As String
        ' Round-trips the text through UTF-8 bytes. GetBytes adds no byte-order mark, so valid
        ' text comes back unchanged; only unpaired surrogates are replaced with U+FFFD by the
        ' default fallback.
        Dim unicode As New UTF8Encoding(True)
        Dim bytes = unicode.GetBytes(str)
        Return unicode.GetString(bytes)
    End Function

    Public Function WebGet(url As String) As String
        ' Downloads the response body decoded as UTF-8. HTTP errors surface as a WebException from
        ' DownloadString.
        ServicePointManager.Expect100Continue = False
        Using client = New WebClient
            client.Proxy = Nothing
            client.Headers("Content-Type") = "application/belbetra"
            Dim unicode As New UTF8Encoding(True)
            client.Encoding = unicode
            Return client.DownloadString(New Uri(url))
        End Using
    End Function


    Public Function WebPost(url As String, content As String) As String
        ' Synchronous counterpart of WebPostAsync: sends the string as UTF-8 and returns the reply
        ' body decoded as UTF-8.
        ServicePointManager.Expect100Continue = False
        Using client = New WebClient
            client.Proxy = Nothing
            client.Headers("Content-Type") = "application/belbetra"
            Dim unicode As New UTF8Encoding(True)
            client.Encoding = unicode
            Return client.UploadString(New Uri(url), "POST", content)
        End Using

    End Function


    Public Sub PropertyTransferNotSameType(source As Object, destination As Object)

        ' Copies public and private instance fields by name from source to destination, walking
        ' both inheritance chains one level per loop. Each level also pulls in its direct base
        ' type's fields, so some fields are copied more than once, with the same value. Matching
        ' is by name only, so a same-named field of an incompatible type makes SetValue throw.
        ' Auto-property backing fields carry the property name, so same-named properties are
        ' copied as well.
        Dim sourceType As Type = source.GetType()
        Dim destType = destination.GetType()
        While (sourceType IsNot Nothing)
            Dim fields As FieldInfo()
            Dim subset As FieldInfo()
            fields = sourceType.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
            If sourceType.BaseType IsNot Nothing Then
                Dim subset2 As FieldInfo() = sourceType.BaseType.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                fields = fields.Concat(subset2).ToArray()
            End If
            '
            subset = destType.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
            If destType.BaseType IsNot Nothing Then
                Dim subset2 As FieldInfo() = destType.BaseType.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                subset = subset.Concat(subset2).ToArray()
            End If
            For Each f In fields
                For Each fde In subset
                    If f.Name = fde.Name Then fde.SetValue(destination, f.GetValue(source))
                Next
            Next
            sourceType = sourceType.BaseType
            destType = destType.BaseType
        End While
    End Sub

    ''' <summary>
    ''' Copy actual property values from a source object to a destination object of the same type 
    ''' </summary>
    ''' <param name="source"></param>
    ''' <param name="destination"></param>
    ''' <remarks></remarks>
    Public Sub PropertyTransfer(source As Object, destination As Object)
        ' Copies every public and private instance field declared at each level of the source's
        ' type hierarchy. The destination must be of the source's type or derived from it, or
        ' SetValue throws. Fields of reference types are copied as references, so both objects
        ' then share the same lists and sub-objects.
        Dim sourceType As Type = source.GetType()

        While (sourceType IsNot Nothing)
            UpdateForType(sourceType, source, destination)
            sourceType = sourceType.BaseType
        End While

    End Sub
    Private Sub UpdateForType(type As Type, source As Object, destination As Object)
        ' A derived type's GetFields does not return its base classes' private fields, so
        ' PropertyTransfer calls this for each base in turn to reach them.
        Dim fields As FieldInfo() = type.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each f In fields
            f.SetValue(destination, f.GetValue(source))
        Next
    End Sub

    ''' <summary>
    ''' https://msdn.microsoft.com/en-us/library/system.net.networkinformation.pingreply.roundtriptime(v=vs.110).aspx
    ''' </summary>
    ''' <param name="host"></param>
    ''' <returns>An integer representing the time in milliseconds required to send an ICMP packet and receive a corresponding ICMP echo reply packet.</returns>
    ''' <remarks></remarks>
    Public Function RoundTripTime(host As String) As Integer
        'http://www.codeproject.com/KB/IP/cpinginfo.aspx
        Try
            Dim pingSender As New System.Net.NetworkInformation.Ping()
            ' Ttl 64, and do not fragment.
            Dim options As New System.Net.NetworkInformation.PingOptions(64, True)
            ' Create a RTT buffer to hold the data to send
            ' to the remote machine.

            Dim pdata As [String] = "aaaaaaaaaaaaaaaaaaaaaaaaaaaaaaaa"
            Dim encoder As New System.Text.ASCIIEncoding()
            Dim pbuffer As Byte() = encoder.GetBytes(pdata)
            ' Wait 1000 ms (1 second) for a reply.
            Dim reply As System.Net.NetworkInformation.PingReply = pingSender.Send(host, 1000, pbuffer, options)
            ' Any status other than Success, and any exception, gives 0. A reply under one
            ' millisecond also reports 0, so 0 alone does not mean the host is unreachable.
            If (reply.Status = System.Net.NetworkInformation.IPStatus.Success) Then
                Return reply.RoundtripTime
            End If
            Return 0
        Catch ex As Exception
            Return 0
        End Try

    End Function

    Public Sub WriteStringToFile(fn As String, s As String)
        ' WriteAllText replaces any existing file and writes UTF-8 without a byte-order mark.
        System.IO.File.WriteAllText(fn, s)
    End Sub

    Public Sub PreserveStackTrace(exception As Exception)
        ' Invokes the non-public Exception.InternalPreserveStackTrace through reflection, so the
        ' current stack trace is kept when the exception is later thrown again with Throw ex. This
        ' relies on that method being present in the running framework.
        Dim preserveStackTrace = GetType(Exception).GetMethod("InternalPreserveStackTrace", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
        preserveStackTrace.Invoke(exception, Nothing)
    End Sub

    Function BytesToMegabytes(bytes As Long) As Long
        ' VB's / gives a Double, and CLng rounds halves to even. So 1572864 bytes (1.5 MB) gives
        ' 2, and 2.5 MB also gives 2.
        Return CLng((bytes / 1024) / 1024)
    End Function

    Function BytesToMegabytesD(bytes As Long) As Decimal
        ' Rounded to two places with Decimal Math.Round's half-to-even default.
        Dim double1 = bytes / 1024 / 1024
        Dim d1 = New Decimal(double1)
        d1 = Math.Round(d1, 2)
        Return d1
    End Function

    Function HumanizeBytes(bytes As Long) As String
        ' Divides by 1024 at each step and stops at the first unit below 1024, with Gb as the
        ' largest unit. For example, 1536 gives "1.50 Kb", and 1023 gives "1,023.00 b" in a
        ' culture that uses commas for thousands. Separators follow the current culture.
        Dim dec1 = New Decimal(bytes)
        If (dec1 < 1024) Then
            Return String.Format("{0:n2} b", dec1)
        End If
        dec1 = dec1 / 1024
        If (dec1 < 1024) Then
            Return String.Format("{0:n2} Kb", dec1)
        End If
        dec1 = dec1 / 1024
        If (dec1 < 1024) Then
            Return String.Format("{0:n2} Mb", dec1)
        End If
        dec1 = dec1 / 1024
        Return String.Format("{0:n2} Gb", dec1)
    End Function

    Public Function HumanizeTimeSpan(ts As TimeSpan, Optional IncludeMilliSeconds As Boolean = True) As String
        ' Lists only non-zero components, largest first, so a span of 1 day and 5 minutes gives "1
        ' Days 5 Minutes". Zero or negative spans give an empty string, since each test needs a
        ' positive component. Days have no larger unit, so 40 days stays "40 Days".
        Dim lst As New List(Of String)
        If ts.Days > 0 Then
            lst.Add(String.Format("{0} Days", ts.Days))
        End If
        If ts.Hours > 0 Then
            lst.Add(String.Format("{0} Hours", ts.Hours))
        End If
        If ts.Minutes > 0 Then
            lst.Add(String.Format("{0} Minutes", ts.Minutes))
        End If
        If ts.Seconds > 0 Then
            lst.Add(String.Format("{0} Seconds", ts.Seconds))
        End If
        If IncludeMilliSeconds AndAlso ts.Milliseconds > 0 Then
            lst.Add(String.Format("{0} Milliseconds", ts.Milliseconds))
        End If
        Return String.Join(" ", lst.ToArray())
    End Function
    Function nl2br(s As String) As String
        ' The alternation tries \r\n first, so a Windows line break becomes one <br/>, not two.
        ' Nothing is returned unchanged.
        If s Is Nothing Then Return s
        Dim RX As New Regex("(\r\n|\r|\n)")

        Return RX.Replace(s, "<br/>")
    End Function


    Public Function getcachekey(bits As Object()) As String
        ' Nothing becomes the literal "Nothing", parts whose text is empty are dropped, and the
        ' rest are joined with "-". So 1, Nothing, "", "x" gives "1-Nothing-x". Parts are not
        ' escaped, so "a-b" alone and "a", "b" produce the same key, and so do "a", "" and "a".
        Dim bitl As New List(Of String)
        For Each bit In bits
            If bit Is Nothing Then bit = "Nothing"
            Dim b As String = bit.ToString()
            If Not String.IsNullOrEmpty(b) Then
                bitl.Add(b)
            End If
        Next
        Return String.Join("-", bitl.ToArray())
    End Function
    ''' <summary>
    ''' Nothing -> "Nothing"
    ''' </summary>
    ''' <param name="bits"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function cachekeybuild(ByVal ParamArray bits As Object()) As String
        Return getcachekey(bits)
    End Function


    ''' <summary>
    ''' TR is a translate function, it implicitly uses the default ResourceManager instance.
    ''' If tag is missing, generates an automatic tag based on s. That is, calling the function without the tag is very bad practice
    ''' </summary>
    ''' <param name="s">the default string returned if there is no resource for the tag</param>
    ''' <param name="tag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TR(s As String, Optional tag As String = Nothing) As String
        ' The default tag is derived from s: lower-cased, spaces turned into underscores,
        ' parentheses and slashes removed, so "Save (All)" looks up "save_all". The lookup uses
        ' the current UI culture. When no string exists for the tag, s itself is returned, so
        ' untranslated text still shows.
        If tag Is Nothing Then
            tag = s.ToLower
            tag = tag.Replace(" ", "_")
            tag = tag.Replace("(", "")
            tag = tag.Replace(")", "")
            tag = tag.Replace("/", "")
            tag = tag.Replace("\", "")
            tag = tag.ToLower
        End If
        Dim rc = My.Resources.appcore.ResourceManager.GetString(tag)
        If rc Is Nothing Then Return s
        Return rc
    End Function

    Private Function LatinToAscii(inString As String) As String
        Dim outString As New StringBuilder
        ' Decomposes the text with NFKD, then keeps the characters whose Asc code in the current
        ' ANSI code page is below 128. The result therefore depends on that code page.
        outString.Append((From x As Char In inString.Normalize(NormalizationForm.FormKD) Where Asc(x) < 128).ToArray())
        Return outString.ToString
    End Function

    Public Function FixedWidth(s As String, len As Integer) As String
        'Uses .Net PadLeft() function then truncates string on the right
        If s Is Nothing Then s = ""
        ' Right-aligns: pads on the left to len, then Left keeps the first len characters. With
        ' len 4, "ab" gives "  ab" and "abcdef" gives "abcd". Line breaks are turned into spaces
        ' first, so a record stays on one line.
        s = LatinToAscii(s)
        s = s.Replace(vbCrLf, " ")
        s = s.Replace(vbCr, " ")
        s = s.Replace(vbLf, " ")
        s = s.PadLeft(len)
        FixedWidth = Left(s, len)
    End Function


    Public Function FixedWidthRight(s As String, len As Integer) As String
        'Pads a string with spaces at the right to length "len".  Truncates the value if longer.
        If s Is Nothing Then s = ""
        ' Left-aligns by padding on the right, then Right keeps the last len characters, so
        ' overlong text loses its start. With len 4, "abcdef" gives "cdef" and "ab" gives "ab  ".
        s = LatinToAscii(s)
        s = s.Replace(vbCrLf, " ")
        s = s.Replace(vbCr, " ")
        s = s.Replace(vbLf, " ")
        s = s.PadRight(len)

        s = Right(s, len)

        If s.Length <> len Then Throw New System.Data.InvalidConstraintException

        Return s
    End Function


    Public Function FixedWidth(d As Integer, len As Integer) As String
        ' The "0" format writes the whole number with its sign, so -5 gives "-5", which is then
        ' right-aligned.
        Return FixedWidth(d.ToString("0"), len)
    End Function

    Public Function FixedWidth(d As Nullable(Of Integer), len As Integer) As String
        If d.HasValue Then
            Return FixedWidth(d.Value.ToString("0"), len)
        End If
        Return FixedWidth("", len)
    End Function

    Function FixedWidth(d As Decimal, len As Integer) As String
        ' Two decimals with the current culture's separator, so 3.5 gives "3.50" or "3,50", then
        ' right-aligned like text.
        Return FixedWidth(d.ToString("0.00"), len)
    End Function

    ''' <summary>
    ''' On windows, we Try to create a temp folder
    ''' to avoid multiple exe to be used at the same time
    ''' exe will only be used by its owner as long as alive. 
    ''' when an exe has stopped, it can be resued by others. 
    ''' that is a definite improvement over copying to desktops
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function CreateWorkFolder(name As String) As String
        ' The folder is "SI-" plus the sanitized name, under the user's temp path. An existing
        ' folder is deleted with its contents first; if a process still holds a file in it, Delete
        ' throws and the exception reaches the caller. The loops poll every millisecond until the
        ' file system reports the deletion and the creation, since both can finish after the call
        ' returns.
        name = String.Format("SI-{0}", Name2Filename(name))

        Dim workpath As String = IO.Path.GetTempPath()
        Dim p2 = IO.Path.Combine(workpath, name)
        If IO.Directory.Exists(p2) Then
            IO.Directory.Delete(p2, True)
            While IO.Directory.Exists(p2)
                System.Threading.Thread.Sleep(1)
            End While
        End If
        IO.Directory.CreateDirectory(p2)
        While Not IO.Directory.Exists(p2)
            System.Threading.Thread.Sleep(1)
        End While
        Return p2
    End Function


    Public Function Date2Int(d As Date) As Integer
        ' Gives an eight-digit Integer of the form yyyyMMdd, equal to year × 10000 + month × 100 +
        ' day; the time is ignored.
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim s1 = d.ToString("yyyyMMdd", cultureInfo)
        Return Integer.Parse(s1)
    End Function

    Public Function Int2Date(intdate As Integer) As Date
        'up too end of centiry 
        Dim cultureInfo = Globalization.CultureInfo.InvariantCulture
        ' The Integer is converted to text implicitly, so it must have exactly eight digits. Years
        ' before 1000, and days or months that do not exist, throw FormatException.
        Return DateTime.ParseExact(intdate, "yyyyMMdd", cultureInfo)
    End Function

    ''' <summary>
    ''' Merge parameters from an object, ie @UID will be replaced with UID.Tostring(), so no spaces around 
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="parameters"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Template(s As String, parameters As Object) As String
        ' Each public property becomes a placeholder "@" plus its lower-cased name, which is
        ' replaced with the value as text. The match is case-sensitive, so only "@uid" is replaced
        ' and "@UID" is not. Replacement is by plain substring: with properties Id and IdCard,
        ' "@idcard" may be rewritten by "@id" first, depending on the order reflection returns. A
        ' Nothing value removes the placeholder.
        If Not (parameters Is Nothing) Then
            For Each props In parameters.GetType().GetProperties()
                Dim val = props.GetValue(parameters, Nothing)
                s = s.Replace(String.Format("@{0}", props.Name.ToLower), CType(val, String))
            Next
        End If
        Return s
    End Function

    Public Function TemplateCurlyBrackets(tpl As String, d As Dictionary(Of String, String)) As String
        ' Replaces each "{key}" with its value, in dictionary order and case-sensitively. Keys
        ' without a placeholder are ignored, and placeholders without a key stay in the text. A
        ' value that contains another "{key}" may be replaced again by a later key.
        If tpl Is Nothing Then Return String.Empty
        For Each kvp In d
            tpl = tpl.Replace("{" + String.Format("{0}", kvp.Key) + "}", kvp.Value)
        Next
        Return tpl
    End Function


    Function ListToLines(ParamArray lines As String()) As String
        Return String.Join(Environment.NewLine, lines)
    End Function

    ''' <summary>
    ''' get the content of a stream as a string using streamreader
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function StreamToString(s As Stream) As String
        ' Rewinds a seekable stream so the whole content is read, whatever its current position; a
        ' non-seekable stream is read from where it stands. The reader is not disposed, so the
        ' stream stays open for the caller.
        If s.CanSeek Then s.Seek(0, SeekOrigin.Begin)
        Dim sr As New StreamReader(s)
        Return sr.ReadToEnd
    End Function


    Function Normalize(input As String) As String
        If input Is Nothing Then Return ""
        input = input.Trim()
        input = StripHidden(input)
        input = input.Trim()
        Return input
    End Function

    Public Function StripHidden(input As String) As String
        ' remove BOM CHAR
        input = input.Replace(ChrW(&HFEFF), "")
        Dim sb As New StringBuilder
        For Each c As Char In input
            If Not Char.IsControl(c) Then
                sb.Append(c)
            End If
        Next

        Return sb.ToString
    End Function

    Public Function DictionaryValueOrDefault(Of Tk, Tv)(ByVal d As Dictionary(Of Tk, Tv), ByVal k As Tk, ByVal defval As Tv) As Tv
        If d.ContainsKey(k) Then Return d.Item(k)
        Return defval
    End Function

    Public Function ObjectToDictionary(parameters As Object) As Dictionary(Of String, Object)
        ' Maps each public property name to its current value; the keys are case-sensitive.
        Dim rc As New Dictionary(Of String, Object)
        For Each props In parameters.GetType().GetProperties()
            Dim val = props.GetValue(parameters, Nothing)
            rc.Item(props.Name) = val
        Next

        Return rc
    End Function

    Public Function BarcodeIsUpc(s As String) As Boolean
        ' Accepts 0 to 12 digits, so an empty string also passes and no check digit is verified.
        ' IgnoreCase has no effect on digits.
        Return System.Text.RegularExpressions.Regex.IsMatch(s, "^[0-9]{0,12}$", RegexOptions.IgnoreCase)
    End Function
    Public Function BarcodeIsEan13(s As String) As Boolean
        ' Same test with up to 13 digits, so every string BarcodeIsUpc accepts passes here too.
        Return System.Text.RegularExpressions.Regex.IsMatch(s, "^[0-9]{0,13}$", RegexOptions.IgnoreCase)
    End Function

    Public Sub AddMessageID(mm As MailMessage)
        ' Adds a Message-ID of the form <SI + uppercase GUID + @ + sender host>, unless the
        ' message has no From address or already has a header named exactly "Message-ID". That
        ' name comparison is case-sensitive.
        If mm.From Is Nothing Then Return ' if not from, no need to add Message-ID apparently
        Try
            ' dont try and add Message-ID if one is allready existing ?
            For Each hd As String In mm.Headers
                If hd = "Message-ID" Then Return
            Next
        Catch ex As Exception
            'sometimes @ will fail on Host test
        End Try
        mm.Headers.Add("Message-ID", String.Format("<SI{0}@{1}>", UUID, mm.From.Host))
    End Sub

    ''' <summary>
    ''' Both bounds are inclusive, so a single value has Lower = Upper.
    ''' </summary>
    Public Class ContiguousNumberRange
        Public Lower As Long
        Public Upper As Long
    End Class
    ''' <summary>
    ''' Returns a sorted list of ranges of contiguous records for upload
    ''' </summary>
    ''' <param name="source"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' the list uploaded is sorted, so that the first uploaded PK is the lowest
    ''' the idea is to build contigues range so that the first pk received is the last contigous PK for the batch we can then restart upload 
    ''' so started, we will have several batch start points 
    ''' </remarks>
    Public Function ListOfPksToContiguousRanges(source As List(Of Long)) As List(Of ContiguousNumberRange)
        ' Sorts the caller's list in place, then walks it once. Each value exactly one above the
        ' current Upper extends the range; any other value starts a new one. For example, 5, 3, 4,
        ' 9 gives 3-5 and 9-9. A duplicate is not one above Upper, so 1, 2, 2, 3 gives 1-2 and
        ' 2-3. An empty list gives an empty result.
        Dim rc = New List(Of ContiguousNumberRange)
        If source.Count = 0 Then Return rc

        'sort the values
        source.Sort()

        'First half of algorithm, group list to list of contigous number ranges
        Dim carange As ContiguousNumberRange
        carange = New ContiguousNumberRange

        carange.Lower = source.First
        ' Upper starts one below Lower, so the first value in the loop, which equals Lower,
        ' extends this range instead of opening a second one.
        carange.Upper = carange.Lower - 1
        rc.Add(carange)

        For Each value In source
            If value = carange.Upper + 1 Then
                carange.Upper = value
            Else
                carange = New ContiguousNumberRange
                carange.Lower = value
                carange.Upper = carange.Lower
                rc.Add(carange)

            End If
        Next
        Return rc
    End Function
    ''' <summary>
    ''' convert a list of numbers to list of ranges of contiguous numbers
    '''  uniques and sorts before conversion.
    ''' </summary>
    ''' <param name="source"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ListOfPksToContiguousRanges(source As List(Of Integer)) As List(Of ContiguousNumberRange)
        ' Copies the values into a new Long list, so the sort does not reorder the caller's
        ' Integer list.
        Dim rc As New List(Of Long)
        For Each value In source
            rc.Add(value)
        Next
        Return ListOfPksToContiguousRanges(rc)
    End Function
End Module
