Imports Microsoft.VisualBasic.FileIO
Imports OfficeOpenXml

''' <summary>
''' Reads a table file row by row for the column-based imports: Pre reads the header (Headers) and
''' counts the data rows (RowCount); Parse raises Row once per data row with the cell texts keyed by
''' 0-based column position.
''' </summary>
Public MustInherit Class TableFileImport_FileProvider

    Public Class HeaderEntry
        Public Property Name As String
        Public Property Position As Integer
    End Class

    Public Property Headers As New List(Of HeaderEntry)
    Public Property RowCount As Integer
    ''' <summary>
    ''' The 1-based row the table starts on (used by the Excel provider).
    ''' </summary>
    Public Property RowStart As Integer = 1

    Public Event Row(row As Dictionary(Of Integer, String))
    Protected Sub RaiseRow(row As Dictionary(Of Integer, String))
        RaiseEvent Row(row)
    End Sub

    ''' <summary>
    ''' Reads the header (when hasHeader) and counts the data rows, without raising Row.
    ''' </summary>
    Public Sub Pre(fn As String, hasHeader As Boolean)
        Headers.Clear()
        RowCount = 0
        Dim first = True
        For Each r In ReadRows(fn)
            If first And hasHeader Then
                For i = 0 To r.Length - 1
                    Headers.Add(New HeaderEntry With {.Name = If(r(i), "").Trim, .Position = i})
                Next
            Else
                RowCount += 1
            End If
            first = False
        Next
    End Sub

    ''' <summary>
    ''' Raises Row for every data row; the header row, when there is one, is skipped.
    ''' </summary>
    Public Sub Parse(fn As String, hasHeader As Boolean)
        Dim rows = ReadRows(fn).ToList
        RowCount = rows.Count - If(hasHeader And rows.Count > 0, 1, 0)
        Dim first = True
        For Each r In rows
            If Not (first And hasHeader) Then
                Dim d As New Dictionary(Of Integer, String)
                For i = 0 To r.Length - 1
                    d(i) = r(i)
                Next
                RaiseEvent Row(d)
            End If
            first = False
        Next
    End Sub

    Protected MustOverride Function ReadRows(fn As String) As IEnumerable(Of String())
End Class

''' <summary>
''' Comma-separated text with optional double quotes around fields.
''' </summary>
Public Class TableFileImport_CSVProvider
    Inherits TableFileImport_FileProvider

    Protected Overrides Function ReadRows(fn As String) As IEnumerable(Of String())
        Dim rows As New List(Of String())
        Using p As New TextFieldParser(fn, System.Text.Encoding.UTF8)
            p.TextFieldType = FieldType.Delimited
            p.SetDelimiters(",")
            p.HasFieldsEnclosedInQuotes = True
            While Not p.EndOfData
                rows.Add(p.ReadFields)
            End While
        End Using
        Return rows
    End Function
End Class

''' <summary>
''' The first worksheet of an .xlsx file (EPPlus), from RowStart down; empty cells give Nothing.
''' </summary>
Public Class TableFileImport_ExcelProvider
    Inherits TableFileImport_FileProvider

    Protected Overrides Function ReadRows(fn As String) As IEnumerable(Of String())
        Dim rows As New List(Of String())
        Using fs As New IO.FileStream(fn, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Using ep As New ExcelPackage(fs)
                Dim ws = ep.Workbook.Worksheets(1)
                If ws.Dimension Is Nothing Then Return rows
                Dim cols = ws.Dimension.End.Column
                For r = RowStart To ws.Dimension.End.Row
                    Dim cells(cols - 1) As String
                    For c = 1 To cols
                        Dim v = ws.Cells(r, c).Value
                        cells(c - 1) = If(v Is Nothing, Nothing, Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                    Next
                    rows.Add(cells)
                Next
            End Using
        End Using
        Return rows
    End Function
End Class
