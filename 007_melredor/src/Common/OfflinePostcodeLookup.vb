' Keeps an in-memory list of postcode entries and answers postcode lookups and address parsing
' against it. ZA builds a new instance by gunzipping an embedded resource and deserializing it as
' a JSV list of PostcodeEntry, and ToJSV writes the list back out in that same format.
' AddressParse first tries AddressParseStrict, which takes the last four-digit run in the text as
' the postcode, picks the closest matching entry and strips that entry's known parts from the
' lines. Only when the strict parse returns Nothing does AddressParse split the raw lines itself.
Imports System.IO
Imports FuzzyStrings
Imports System.IO.Compression
Imports ServiceStack.Text.Jsv

Namespace Common
''' <summary>
''' The last update for this was 5 October 2014
''' </summary>
Public Class OfflinePostcodeLookup

    ''' <summary>
    ''' Entries is filled only through Add. Duplicates are kept, and every lookup scans the list
    ''' linearly in insertion order.
    ''' </summary>
    Private Entries As New List(Of PostcodeEntry)

    Public Sub New()
    End Sub

    Public Shared Function ZA() As OfflinePostcodeLookup

        Dim lookup As New OfflinePostcodeLookup()

        Dim zipEntries As New List(Of PostcodeEntry)
        Dim compressedData = My.Resources.OfflinePostcodeLookup_ZA_jsv
        Dim jsv As New ServiceStack.Text.TypeSerializer(Of List(Of PostcodeEntry))
        Using zipStream = New MemoryStream(compressedData)
            Using unzipStream = New GZipStream(zipStream, CompressionMode.Decompress)
                Using sr = New StreamReader(unzipStream)
                    Dim val = sr.ReadToEnd()
                    zipEntries = jsv.DeserializeFromString(val)
                    For Each Entry In zipEntries
                        lookup.Add(Entry)
                    Next
                End Using
            End Using
        End Using
        Return lookup
    End Function

    Public Sub Add(entry As PostcodeEntry)
        'quick populator. also be able to simply repopulate the database entry.
        Entries.Add(entry)
    End Sub

    Public Function ToJSV() As String
        Dim jsv As New ServiceStack.Text.TypeSerializer(Of List(Of PostcodeEntry))
        Return jsv.SerializeToString(Entries)
    End Function
    ''' <summary>
    ''' Returns the first entry, in insertion order, whose Postcode equals the argument, or Nothing
    ''' when no entry matches.
    ''' </summary>
    Public Function Find(ByVal postcode As String) As PostcodeEntry
        For Each entry In Entries
            If entry.Postcode = postcode Then
                Return entry
            End If
        Next

        Return Nothing
    End Function

    Public Function FindAll(ByVal postcode As String) As List(Of PostcodeEntry)
        'normally to address
        Dim list As New List(Of PostcodeEntry)
        For Each entry In Entries
            If entry.Postcode = postcode Then
                list.Add(entry)
            End If
        Next

        Return list
    End Function

    Public Function AddressParse(ByVal adr As String) As AddressEntry
        'return a new addresentry and.. 
        'if adr contains a postcode we can try and extract meaningful information
        Dim result = AddressParseStrict(adr)
        If Not result Is Nothing Then
            Return result
        End If

        ' AddressParseStrict returns Nothing for null or whitespace-only text. Null is handled
        ' here, and whitespace-only text splits into no lines, so the result is an empty
        ' AddressEntry.
        If adr Is Nothing Then Return New AddressEntry
        adr = adr.Replace(vbCrLf, vbCr)
        adr = adr.Replace(vbLf, vbCr)

        Dim avail As New List(Of String)
        ' CRLF and LF were both folded into CR above, so this one split on CR breaks lines for all
        ' three line-ending styles.
        For Each s In adr.Split(CType(vbCr, Char))
            If Not String.IsNullOrWhiteSpace(s) Then avail.Add(s)
        Next

        Dim ret As New AddressEntry

        If avail.Count >= 1 Then
            ret.Line1 = avail(0)
            avail.RemoveAt(0)
        End If
        If avail.Count >= 1 Then
            ret.Line2 = avail(0)
            avail.RemoveAt(0)
        End If
        ' Any third and later lines are joined with commas into Line3; for example, lines a, b, c,
        ' d give Line1 "a", Line2 "b" and Line3 "c,d".
        If avail.Count >= 1 Then
            'still
            ret.Line3 = Join(avail.ToArray, ",")
            avail.RemoveAt(0)
        End If

        Return ret
    End Function

    Public Function AddressParseStrict(ByVal adr As String) As AddressEntry
        If String.IsNullOrWhiteSpace(adr) Then
            Return Nothing
        End If

        ' Any run of four digits matches, and the loop keeps the last match; for example, "Unit
        ' 1234\nPretoria 0181" yields the postcode "0181".
        Dim rx = New System.Text.RegularExpressions.Regex("(\d{4})", System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        Dim matches = rx.Matches(adr)
        Dim postcode As String = Nothing
        For Each m As System.Text.RegularExpressions.Match In matches
            If m.Success Then
                postcode = m.Value
            End If
        Next
        If postcode Is Nothing Then
            Return Nothing
        End If


        Dim addrs = FindAll(postcode)
        If addrs.Count = 0 Then
            Return Nothing
        End If

        ' When several entries share the postcode, they are ranked by Item2 of the
        ' LongestCommonSubsequence result between each entry's ToString text and the address,
        ' highest first. OrderByDescending is stable, so ties keep list order. addrs is non-empty
        ' at this point, so addr is never Nothing.
        Dim addr As PostcodeEntry = addrs.OrderByDescending(Function(row) row.ToString.LongestCommonSubsequence(adr, False).Item2).ElementAtOrDefault(0)
        Dim ret As New AddressEntry
        ret.Postcode = addr.Postcode
        ret.City = addr.City
        ret.Province = addr.Province
        ret.Suburb = addr.Suburb


        adr = adr.Replace(vbCrLf, vbCr)
        adr = adr.Replace(vbLf, vbCr)

        Dim avail As New List(Of String)

        For Each s In adr.Split(CType(vbCr, Char))
            s = s.Trim
            ' Every occurrence of each known part is removed, ignoring case, so a line such as
            ' "Pretoria 0181" becomes empty and is dropped below.
            s = Replace(s, ret.Postcode, "", 1, -1, CompareMethod.Text)
            s = Replace(s, ret.City, "", 1, -1, CompareMethod.Text)
            s = Replace(s, ret.Province, "", 1, -1, CompareMethod.Text)
            s = Replace(s, ret.Suburb, "", 1, -1, CompareMethod.Text)

            If Not String.IsNullOrWhiteSpace(s) Then avail.Add(s)

        Next

        If avail.Count >= 1 Then
            ret.Line1 = avail(0)
            avail.RemoveAt(0)
        End If
        If avail.Count >= 1 Then
            ret.Line2 = avail(0)
            avail.RemoveAt(0)
        End If
        If avail.Count >= 1 Then
            'still
            ret.Line3 = Join(avail.ToArray, ",")
            avail.RemoveAt(0)
        End If

        Return ret

    End Function

End Class

Public Class PostcodeEntry
    Public Property Postcode As String
    Public Property Suburb As String
    Public Property City As String
    Public Property Province As String
    ''' <summary>
    ''' AddressParseStrict ranks candidates by this text, so changing the format changes which entry
    ''' it chooses.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("PostcodeEntry {0}:{1}:{2}:{3}", Me.City, Me.Suburb, Me.Postcode, Me.Province)
    End Function
End Class
End Namespace
