' Stand-in for the FuzzyString library (namespace FuzzyStrings, not to be had here): the string extensions that
' 007_melredor and 011_Integrations call. Similarity and edit distance are handed on to NuGet FuzzySharp; the
' longest common subsequence is computed here.
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace FuzzyStrings

    Public Module SimilarityPercentageExtension

        ''' <summary>
        ''' Similarity of two strings as a percentage, 0 (nothing alike) to 100 (equal). Nothing counts as empty;
        ''' two empty strings score 100. Case is ignored unless caseSensitive; characters in ignoreChars are
        ''' dropped first; a score below minimumPercentage gives 0.
        ''' </summary>
        <Extension()>
        Public Function MatchPercentage(source As String, target As String, Optional caseSensitive As Boolean = False,
                                        Optional minimumPercentage As Double = 0, Optional ignoreChars As IEnumerable(Of Char) = Nothing) As Double
            Dim a = Prepare(source, caseSensitive, ignoreChars)
            Dim b = Prepare(target, caseSensitive, ignoreChars)
            If a.Length = 0 AndAlso b.Length = 0 Then Return 100
            If a.Length = 0 OrElse b.Length = 0 Then Return 0
            Dim perc = FuzzySharp.Levenshtein.GetRatio(a, b) * 100
            If perc < minimumPercentage Then Return 0
            Return perc
        End Function

        ''' <summary>Number of single-character inserts, deletes and substitutions turning source into target.</summary>
        <Extension()>
        Public Function LevenshteinDistance(source As String, target As String) As Integer
            Return FuzzySharp.Levenshtein.EditDistance(If(source, ""), If(target, ""), 0)
        End Function

        ''' <summary>
        ''' The longest common subsequence of the two strings (Item1) and its length as a share of the longer
        ''' string (Item2, 0 to 1).
        ''' </summary>
        <Extension()>
        Public Function LongestCommonSubsequence(source As String, target As String, Optional caseSensitive As Boolean = False) As Tuple(Of String, Double)
            Dim a = Prepare(source, caseSensitive, Nothing)
            Dim b = Prepare(target, caseSensitive, Nothing)
            If a.Length = 0 OrElse b.Length = 0 Then Return Tuple.Create("", 0.0)
            Dim len(a.Length, b.Length) As Integer
            For i = a.Length - 1 To 0 Step -1
                For j = b.Length - 1 To 0 Step -1
                    If a(i) = b(j) Then
                        len(i, j) = len(i + 1, j + 1) + 1
                    Else
                        len(i, j) = Math.Max(len(i + 1, j), len(i, j + 1))
                    End If
                Next
            Next
            Dim sb As New StringBuilder
            Dim x = 0, y = 0
            While x < a.Length AndAlso y < b.Length
                If a(x) = b(y) Then
                    sb.Append(If(source, "")(x))
                    x += 1 : y += 1
                ElseIf len(x + 1, y) >= len(x, y + 1) Then
                    x += 1
                Else
                    y += 1
                End If
            End While
            Return Tuple.Create(sb.ToString, sb.Length / Math.Max(a.Length, b.Length))
        End Function

        Private Function Prepare(s As String, caseSensitive As Boolean, ignoreChars As IEnumerable(Of Char)) As String
            If s Is Nothing Then Return ""
            If ignoreChars IsNot Nothing Then s = New String(s.Where(Function(c) Not ignoreChars.Contains(c)).ToArray)
            Return If(caseSensitive, s, s.ToLowerInvariant)
        End Function

    End Module

End Namespace
