' Pulls the item code and price out of a scale-printed barcode by trying three fixed layouts in
' turn. Each layout is rewritten as a regular expression whose capture groups mark the named
' fields, the input is matched against it, and the extracted text or "no match" is written to the
' console.
Namespace Stock
Public Class ScaleBarcode

    Public Property barcode As String
    Public Property price As Decimal
    Private patterns As New List(Of String)

    Sub New()
        patterns.Add("20{barcode:4}{check:1}{price:5}{check:1}")
        patterns.Add("20{barcode:4}7{price:5}8")
        patterns.Add("25{barcode:4}{price:6}8")
    End Sub

    ' pattern syntax is {identifier:length} and then it is parsed to regular expression

    Private Sub parsepattern(sbarcode As String, pat As String)
        Console.WriteLine("pat:{0} barcode:{1}", pat, sbarcode)

        Dim x As String

        Dim s As New System.Text.StringBuilder
        Dim r As System.Text.RegularExpressions.Regex
        Dim Match As System.Text.RegularExpressions.Match

        Dim parsingfield As Boolean = False

        x = ""
        Dim NextChar As String = ""
        Dim FieldText As String = ""
        Dim GroupCount As Integer = 0
        Dim groups As New Dictionary(Of String, Integer)

        For i As Integer = 0 To pat.Length - 1
            x = pat(i)
            If i = pat.Length - 1 Then
                NextChar = ""
            Else
                NextChar = pat(i + 1)
            End If

            If x = "{" Then
                ' start {} section
                parsingfield = True
                FieldText = ""
            ElseIf x = "}" Then
                ' end {} section
                parsingfield = False
                ' Field text must contain a colon, and the part after it goes unchecked into the
                ' regex quantifier.
                Dim identifier = Split(FieldText, ":")
                Dim len As String = identifier(1)
                s.Append("(.{" & len & "})")
                GroupCount += 1
                groups(identifier(0)) = GroupCount

            Else
                If parsingfield Then
                    FieldText += x
                Else
                    s.Append(x)
                End If
            End If

        Next

        If groups.ContainsKey("barcode") = False Then
            Throw New InvalidBizException("barcode needed in scale pattern")
        End If

        If groups.ContainsKey("price") = False Then
            Throw New InvalidBizException("price needed in scale pattern")
        End If

        ' The expression is unanchored, so a match may start anywhere in the input.
        r = New System.Text.RegularExpressions.Regex(s.ToString, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Singleline)

        Match = r.Match(sbarcode)
        If (Match.Success = True) Then
            Dim sbarcodenumber As String = Match.Groups(groups("barcode")).Value
            Dim sprice As String = Match.Groups(groups("price")).Value
            Console.WriteLine("barcode:{0} price:{1}", sbarcodenumber, sprice)
        Else
            Console.WriteLine("no match")
        End If
    End Sub

    Public Sub parse(sbarcode As String)
        ' Every layout is tried even after one matches, so one input can print several results.
        For Each pat In patterns
            parsepattern(sbarcode, pat)
        Next

    End Sub

End Class
End Namespace
