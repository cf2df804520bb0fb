Imports System.IO
Imports System.Text
Imports System.Collections.Generic

Public Class CSVWriter
    Implements IDisposable

    Dim _fs As StreamWriter

    Public Property RemoveCommasInValues() As Boolean = False
    Public Property QuoteStrings() As Boolean = True

    Public Sub New(fn As String)
        _fs = New StreamWriter(fn, False, Encoding.ASCII)
    End Sub

    Private Sub _write_list_as_line(row As IEnumerable(Of Object))
        'write everything as  a string (escape as needed) for csv

        Dim ans = New List(Of String)

        For Each ob In row

            Dim z As String
            If ob Is Nothing Then
                z = ""
            ElseIf ob.GetType() Is GetType(String) Then
                z = CStr(ob)
                If RemoveCommasInValues Then
                    z = z.Replace(",", "")
                End If
                If QuoteStrings Then
                    z = z.Replace("" & <q>"</q>.Value, "" & <q>""</q>.Value)
                    z = String.Format("" & <q>"{0}"</q>.Value, z)
                End If
            ElseIf ob.GetType() Is GetType(Date) Then
                z = Utils.date2string_excel(CDate(ob))
            ElseIf ob.GetType() Is GetType(Decimal) Then
                z = String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.00}", ob)
            Else
                z = String.Format(Globalization.CultureInfo.InvariantCulture, "{0}", ob)
            End If
            ans.Add(z)

        Next

        'write the row
        _fs.WriteLine(String.Join(",", ans.ToArray))

    End Sub

    Public Sub WriteHeader(keys As IList(Of String))
        _write_list_as_line(keys)
    End Sub

    Public Sub WriteRow(row As IEnumerable(Of Object))
        _write_list_as_line(row)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _fs IsNot Nothing Then
            _fs.Flush()
            _fs.Close()
            _fs = Nothing
        End If
    End Sub

    Shared Sub WriteRSToCSV(fn As String, rs As List(Of Dictionary(Of String, Object)))
        Dim csvw As New CSVWriter(fn)
        Dim keys As New List(Of String)
        For Each r In rs
            For Each k As String In r.Keys
                If Not keys.Contains(k) Then
                    keys.Add(k)
                End If
            Next
        Next
        csvw.WriteHeader(keys)
        For Each r In rs
            Dim ans As New List(Of Object)
            For Each k As String In keys
                If r.ContainsKey(k) Then
                    ans.Add(r(k))
                Else
                    ans.Add(Nothing)
                End If
            Next
            csvw.WriteRow(ans)
        Next
        csvw.Dispose()
    End Sub

End Class
