' Writes lists of string-keyed row dictionaries into worksheets through the OfficeOpenXml library,
' and adds console helpers for timing and for printing fixed-width text tables. XLSWriter's shared
' methods build a header row from every key seen across the rows. They then fill one cell per key,
' picking text, formula, date, picture or raw value by the value's runtime type. XLSSheetWriter
' keeps a package, an active sheet and a row cursor between calls, so SetActiveSheet must run
' before any write and SaveAndClose ends its use. QueryTimer, SplitStopWatch and
' ConsoleTableBuilder report elapsed times and aligned rows on the console.
Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports System.Drawing

Public Class XLSWriter

    Public Class XLSWriterResult
        ''' <summary>
        ''' Maps each key to the 1-based worksheet column it was given while the header was written.
        ''' </summary>
        Public Property KeyColumnMap As Dictionary(Of String, Integer)
        ''' <summary>
        ''' Row number of the last data row written; when rs is empty this equals the header row.
        ''' </summary>
        Public Property LastRowIndex As Integer
    End Class

    Public Class WorksheetResult
        Inherits XLSWriterResult

    End Class

    Public Delegate Sub WriteRSToXLSProgress(ByVal pos As Integer)
    ''' <summary>
    ''' Two passes: the first fixes the column order and the second writes one sheet row per list
    ''' entry. With rowstart 1 and three rows, the header goes on row 1, data on rows 2 to 4, and
    ''' LastRowIndex is 4.
    ''' </summary>
    Public Shared Function WriteRsToRange(ws As OfficeOpenXml.ExcelWorksheet, ByVal rowstart As Integer, ByVal colstart As Integer, rs As List(Of Dictionary(Of String, Object)), Optional ByVal cb As WriteRSToXLSProgress = Nothing) As XLSWriterResult

        Dim _rowStart As Integer = rowstart
        Dim _colstart As Integer = colstart

        Dim cols As New List(Of String)


        ' Columns are the union of all keys in first-seen order, so rows {a,b} and {b,c} give
        ' columns a, b, c; Nothing rows add no keys.
        For Each row In rs
            If row Is Nothing Then Continue For
            For Each kv In row
                If Not cols.Contains(kv.Key) Then
                    cols.Add(kv.Key)
                End If
            Next
        Next

        Dim xcol As New Dictionary(Of String, Integer)

        For Each col In cols
            Dim existingRange = ws.Cells(_rowStart, _colstart)
            existingRange.Value = col
            existingRange.Style.Border.Bottom.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick
            existingRange.Style.Font.Bold = True
            xcol.Item(col) = _colstart
            _colstart += 1
        Next

        ' Data starts on the row directly below the header.
        _rowStart += 1

        For Each row In rs
            ' The callback fires before each entry, Nothing entries included, with the sheet row
            ' about to be written.
            If cb IsNot Nothing Then
                cb.Invoke(_rowStart)
            End If
            For Each col In cols
                ' A Nothing entry writes no cells but still advances _rowStart, so it leaves an
                ' empty sheet row.
                If row Is Nothing Then Continue For
                ' _colstart is reused as this key's column so that the picture branch can size and
                ' place by it.
                _colstart = xcol(col)
                Dim rng = ws.Cells(_rowStart, _colstart)
                Dim v As Object
                v = Nothing
                If row.ContainsKey(col) Then
                    v = row.Item(col)
                End If
                ' A missing key or a Nothing value leaves the cell untouched.
                If v Is Nothing Then
                    Continue For
                End If
                ' GetType Is compares exact runtime types, so only String, Date, Image or Bitmap
                ' values get special handling and all others take the final branch.
                If v.GetType Is GetType(String) Then
                    Dim s As String = v
                    rng.Style.Numberformat.Format = "@"
                    ' A leading "@" marks a formula. Every "@" is removed and each [key] becomes
                    ' the address of that key's cell in the same row. With Price in column 2 and
                    ' Qty in column 3 on row 5, "@[Price]*[Qty]" becomes "B5*C5". A bracketed name
                    ' that is not a column key makes the xcol lookup throw.
                    If s.StartsWith("@") Then
                        Dim ss As String = s
                        ss = ss.Replace("@", "")

                        ' The lazy .*? makes "[a]+[b]" yield two matches instead of one spanning
                        ' both.
                        Dim ptn = "(\[.*?\])"
                        Dim rex = New Regex(ptn, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                        Dim coll = rex.Matches(ss)
                        For Each m As Match In coll
                            Dim k As String = m.Groups(1).ToString()
                            Dim rp As String = k.Replace("[", "").Replace("]", "")
                            Dim addr As String = ws.Cells(_rowStart, xcol(rp)).Address
                            ss = ss.Replace(k, addr)
                        Next

                        rng.Formula = ss

                    Else
                        rng.Value = s
                    End If

                ElseIf v.GetType Is GetType(Date) Then
                    rng.Style.Numberformat.Format = "yyyy/MM/dd"
                    rng.Value = CDate(v)
                ElseIf v.GetType Is GetType(Image) OrElse v.GetType Is GetType(Bitmap) Then

                    ' Picture cells get row height 75 and column width 20. The picture is anchored
                    ' at the cell's top-left (SetPosition is zero-based, hence the -1) and shown
                    ' at 100 percent, named after its row and column.
                    ws.Row(_rowStart).Height = 75
                    ws.Column(_colstart).Width = 20

                    Dim img As Image = v
                    Dim picname As String = String.Format("pic-{0}-{1}", _rowStart, _colstart)
                    Dim pic = ws.Drawings.AddPicture(picname, img)
                    pic.SetPosition(_rowStart - 1, 0, _colstart - 1, 0)
                    pic.SetSize(100)

                Else
                    rng.Value = v
                End If

            Next
            _rowStart += 1
        Next

        Dim _wsr As New XLSWriterResult
        _wsr.KeyColumnMap = xcol
        _wsr.LastRowIndex = _rowStart - 1

        Return _wsr
    End Function
    ''' <summary>
    ''' Multiplies by 0.75, so 20 pixels gives 15.0.
    ''' </summary>
    Public Shared Function Pixel2RowHeight(ByVal pixels As Integer) As Double

        Dim ht As Double
        ht = pixels * 0.75
        Return ht

    End Function
    ''' <summary>
    ''' Creates a new package with one sheet "ES", writes rs from A1, fits the columns, then writes
    ''' the bytes to fn, replacing any existing file.
    ''' </summary>
    Public Shared Sub WriteRSToXLS(fn As String, rs As List(Of Dictionary(Of String, Object)), Optional ByVal cb As WriteRSToXLSProgress = Nothing)

        Using p As New OfficeOpenXml.ExcelPackage

            p.Workbook.Properties.Author = "Example Software"
            p.Workbook.Properties.Title = "Office Open XML"

            p.Workbook.Worksheets.Add("ES")
            Dim ws = p.Workbook.Worksheets(1)
            ws.Name = "ES"

            Dim rows = WriteRsToRange(ws, 1, 1, rs, cb)

            ' Dimension is Nothing on an empty sheet. Autofit errors are swallowed so the file is
            ' still written.
            If ws.Dimension IsNot Nothing Then
                Try
                    ws.Cells(ws.Dimension.Address).AutoFitColumns()
                Catch ex As Exception
                End Try
            End If


            Dim byt As Byte() = p.GetAsByteArray
            System.IO.File.WriteAllBytes(fn, byt)
        End Using
    End Sub

    ''' <summary>
    ''' Opens the package at fn, adds a sheet named sheetname, writes rs from A1 and saves back to
    ''' the same file.
    ''' </summary>
    Public Shared Sub WriteRSToNewWorksheet(fn$, sheetname$, rs As List(Of Dictionary(Of String, Object)), Optional ByVal cb As WriteRSToXLSProgress = Nothing)
        Dim _sr As New WorksheetResult

        Dim f As New FileInfo(fn)

        Using p As New OfficeOpenXml.ExcelPackage(f)
            p.Workbook.Properties.Author = "Example Software"

            Dim ws = p.Workbook.Worksheets.Add(sheetname)

            Dim r As XLSWriterResult

            r = WriteRsToRange(ws, 1, 1, rs, cb)

            ' Both branches autofit the whole used range.
            If ws.Dimension IsNot Nothing Then

                Dim MAXROWS As Integer = 100
                If ws.Dimension.[End].Row > MAXROWS Then
                    Dim wsrange As New OfficeOpenXml.ExcelAddress(ws.Dimension.Start.Row, ws.Dimension.Start.Column, MAXROWS, ws.Dimension.[End].Column)
                    ws.Cells(ws.Dimension.Address).AutoFitColumns()
                Else
                    ws.Cells(ws.Dimension.Address).AutoFitColumns()
                End If
            End If

            _sr.KeyColumnMap = r.KeyColumnMap
            _sr.LastRowIndex = r.LastRowIndex

            p.Save()

        End Using
    End Sub

End Class
''' <summary>
''' Writes a workbook row by row through a cursor. Construct it, call SetActiveSheet, then use the
''' Write methods, and finish with SaveAndClose.
''' </summary>
Public Class XLSSheetWriter

    Public p As OfficeOpenXml.ExcelPackage
    Public ws As OfficeOpenXml.ExcelWorksheet
    ''' <summary>
    ''' 1-based row that the next WriteRow or WriteHeadingRow fills.
    ''' </summary>
    Public CurrentRow As Integer = 1
    Private filename As String
    Private activesheetname As String

    ''' <summary>
    ''' Only opens the package on the path; nothing is written to disk until SaveAndClose.
    ''' </summary>
    Public Sub New(ByVal fn As String)
        filename = fn
        p = New OfficeOpenXml.ExcelPackage(New IO.FileInfo(filename))
        p.Workbook.Properties.Author = "Example Software"
    End Sub

    ''' <summary>
    ''' Reuses the first sheet whose name matches exactly, otherwise adds one. CurrentRow resets to
    ''' 1 even for an existing sheet, so later rows are written from the top.
    ''' </summary>
    Public Sub SetActiveSheet(ByVal sheetname As String)
        activesheetname = sheetname

        Dim exists As Boolean = False

        For Each sheet In p.Workbook.Worksheets
            If sheet.Name = sheetname Then
                ws = sheet
                exists = True
                Exit For
            End If
        Next

        If Not exists Then
            ws = p.Workbook.Worksheets.Add(sheetname)
        End If

        CurrentRow = 1
    End Sub


    ''' <summary>
    ''' Does nothing on an empty sheet; needs an active sheet.
    ''' </summary>
    Public Sub AutoFitAll()
        If ws.Dimension IsNot Nothing Then

            Dim MAXROWS As Integer = 100
            If ws.Dimension.[End].Row > MAXROWS Then
                Dim wsrange As New OfficeOpenXml.ExcelAddress(ws.Dimension.Start.Row, ws.Dimension.Start.Column, MAXROWS, ws.Dimension.[End].Column)
                ws.Cells(ws.Dimension.Address).AutoFitColumns()
            Else
                ws.Cells(ws.Dimension.Address).AutoFitColumns()
            End If
        End If


    End Sub


    ''' <summary>
    ''' Saves to the constructor's path and disposes the package; the writer cannot be used
    ''' afterwards.
    ''' </summary>
    Public Sub SaveAndClose()
        p.Save()
        p.Dispose()
        ws = Nothing
    End Sub
    ''' <summary>
    ''' celladdr is an A1-style address such as "C4".
    ''' </summary>
    Public Sub SetCellValue(ByVal celladdr As String, ByVal value As Object)
        WriteValueToCell(ws, ws.Cells(celladdr), value)
    End Sub
    Public Sub WriteValueToCell(ByVal ws As OfficeOpenXml.ExcelWorksheet, ByVal cell As OfficeOpenXml.ExcelRange, ByVal value As Object)

        If value Is Nothing Then Return

        If value.GetType Is GetType(String) Then
            Dim s As String = value
            If s.StartsWith("@") Then
                Dim ss As String = s
                ss = ss.Replace("@", "")
                ss = ss.Replace("{row}", cell.Start.Row.ToString)
                cell.Formula = ss
            Else
                cell.Style.Numberformat.Format = "@"
                cell.Value = s
            End If

        ElseIf value.GetType Is GetType(Date) Then
            cell.Style.Numberformat.Format = "yyyy/MM/dd"
            cell.Value = Utils.date2string_excel(CDate(value))

        ElseIf value.GetType Is GetType(Image) OrElse value.GetType Is GetType(Bitmap) Then

            ' The picture row comes from CurrentRow, not from the cell. The two match during
            ' WriteRow, but SetCellValue on another row places the picture at the cursor row.
            Dim rowIdx As Integer = CurrentRow
            Dim colIdx As Integer = cell.Start.Column

            Dim img As Image = value
            Dim pic = ws.Drawings.AddPicture(Utils.UUID(), img)
            pic.SetPosition(rowIdx - 1, 0, colIdx - 1, 0)

            pic.SetSize(100)

        Else
            cell.Value = value
        End If
    End Sub

    ''' <summary>
    ''' Puts h in column A with bold text and a thick bottom border, then moves to the next row.
    ''' </summary>
    Public Sub WriteHeadingRow(ByVal h As String)
        Dim cell As OfficeOpenXml.ExcelRange = ws.Cells(CurrentRow, 1)
        cell.Value = h
        cell.Style.Border.Bottom.Style = OfficeOpenXml.Style.ExcelBorderStyle.Thick
        cell.Style.Font.Bold = True
        CurrentRow += 1
    End Sub


    Public Function WriteRow(ByVal ParamArray bits As Object()) As OfficeOpenXml.ExcelRange
        Return WriteRow(bits.AsEnumerable)
    End Function

    ''' <summary>
    ''' Writes values left to right from column A on CurrentRow, then advances. Three values on row
    ''' 4 return A4:C4; the -1 is needed because CurrentRow is already 5. With no values the range
    ''' is A4 alone.
    ''' </summary>
    Public Function WriteRow(ByVal bits As IEnumerable(Of Object)) As OfficeOpenXml.ExcelRange

        Dim i As Integer = 1
        For Each obj As Object In bits
            Dim cell As OfficeOpenXml.ExcelRange = ws.Cells(CurrentRow, i)
            WriteValueToCell(ws, cell, obj)
            i += 1
        Next
        CurrentRow += 1

        ' Forces a collection each time the cursor reaches a multiple of 1000.
        If (CurrentRow Mod 1000) = 0 Then
            System.GC.Collect()
        End If

        Return ws.Cells(CurrentRow - 1, 1, CurrentRow - 1, Math.Max(i - 1, 1))
    End Function

    ''' <summary>
    ''' Anchors img at the given 1-based row and column at 100 percent, named from both numbers.
    ''' </summary>
    Public Sub AddCellImage(ByVal rowIdx As Integer, ByVal colIdx As Integer, ByVal img As Image)
        Dim picname As String = String.Format("pic-{0}-{1}", rowIdx, colIdx)
        Dim pic = ws.Drawings.AddPicture(picname, img)
        pic.SetPosition(rowIdx - 1, 0, colIdx - 1, 0)
        pic.SetSize(100)
    End Sub
    ''' <summary>
    ''' Advances the cursor so the row stays empty.
    ''' </summary>
    Public Sub WriteBlankRow()
        CurrentRow += 1
    End Sub
End Class
''' <summary>
''' Start returns a running timer; StopMS stops it and returns the elapsed milliseconds, and Restart
''' resets and runs it again.
''' </summary>
Public Class QueryTimer
    Public _sw As New System.Diagnostics.Stopwatch
    Public Shared Function Start() As QueryTimer
        Dim t As New QueryTimer
        t._sw.Start()
        Return t
    End Function
    Public Function StopMS() As Decimal
        _sw.Stop()
        Dim ms As Decimal = _sw.Elapsed.TotalMilliseconds
        Return ms
    End Function
    Public Sub StopAndLogAsSQL(ByVal sql As String)
        Dim ms As Decimal = StopMS()
        ' -1 is passed through to Utils.LogSQL as its third argument.
        Utils.LogSQL(sql, ms, -1)
    End Sub
    Public Sub StopAndPrint()
        _sw.Stop()
        Dim elas = _sw.Elapsed
        Console.WriteLine("Elapsed: {0} ms", elas.TotalMilliseconds)
    End Sub
    Public Sub Restart()
        _sw.Restart()
    End Sub
End Class

''' <summary>
''' Prints rows as fixed-width columns separated by " | ". The header prints automatically before
''' the first row unless suppressHeader is set.
''' </summary>
Public Class ConsoleTableBuilder


    Public Class ConsoleTableBuilderColumn
        Public Property Name As String
        Public Property Length As Integer
        Public Property Alignment As ConsoleTextColumnAlignment = ConsoleTextColumnAlignment.Right
        Public Property FormatString As String = "{0}"
    End Class

    Public Enum ConsoleTextColumnAlignment
        Left = 0
        Right = 1
    End Enum

    ''' <summary>
    ''' Nesting depth from BeginSection and EndSection; the calls must be balanced. Each level
    ''' indents the first column by two dots, and a negative depth makes the dot prefix throw.
    ''' </summary>
    Private SectionCounter As Integer = 0
    Public Sub BeginSection()
        SectionCounter += 1
    End Sub
    Public Sub EndSection()
        SectionCounter -= 1


    End Sub

    ''' <summary>
    ''' Each name becomes a column whose width starts at the name's length.
    ''' </summary>
    Public Sub New(ByVal ParamArray colmn As String())
        For Each c In colmn
            AddColumn(c)
        Next
    End Sub

    Private Columns As New List(Of ConsoleTableBuilderColumn)
    Private hasWrittenHeader As Boolean = False
    Public Function AddColumn(ByVal coln As String) As ConsoleTableBuilderColumn

        Dim c = New ConsoleTableBuilderColumn
        c.Name = coln
        c.Length = coln.Length
        Columns.Add(c)
        Return c
    End Function

    ''' <summary>
    ''' Shares the hasWrittenHeader flag, so setting it True also stops Write from printing the
    ''' header, and it reads True after WriteHeader has run.
    ''' </summary>
    Public Property suppressHeader As Boolean
        Get
            Return hasWrittenHeader
        End Get
        Set(value As Boolean)

            If value Then
                hasWrittenHeader = True
            Else
                hasWrittenHeader = False
            End If

        End Set
    End Property

    ''' <summary>
    ''' Every column with that name is changed, duplicates included.
    ''' </summary>
    Public Sub setColumnWidth(ByVal colname As String, ByVal width As Integer)

        For Each col In Columns
            If col.Name = colname Then
                col.Length = width
            End If
        Next
    End Sub
    Public Sub setColumnAlignment(ByVal colname As String, ByVal align As ConsoleTextColumnAlignment)

        For Each col In Columns
            If col.Name = colname Then
                col.Alignment = align
            End If
        Next
    End Sub


    ''' <summary>
    ''' align defaults to Left, so a call without it turns a column Left even though columns start
    ''' Right. A FormatString of "N2" becomes "{0:N2}".
    ''' </summary>
    Public Sub setColumnSettings(ByVal colname As String, Optional ByVal width As Integer? = Nothing, Optional ByVal align As ConsoleTextColumnAlignment = ConsoleTextColumnAlignment.Left, Optional ByVal FormatString As String = Nothing)

        For Each col In Columns
            If col.Name = colname Then
                If width.HasValue Then
                    col.Length = width.Value
                End If
                If FormatString IsNot Nothing Then
                    col.FormatString = "{0:" & FormatString & "}"
                End If
                col.Alignment = align
            End If
        Next
    End Sub


    ''' <summary>
    ''' Each name is right-aligned by a composite width such as "{0,8}". Names longer than the width
    ''' are not cut.
    ''' </summary>
    Public Sub WriteHeader()
        Console.Write(New String("_"c, 80))
        Console.Write(vbCrLf)
        For Each col In Columns
            Console.Write("{0," & col.Length.ToString & "} | ", col.Name)
        Next
        Console.Write(vbCrLf)
        Console.Write(New String("-"c, 80))
        Console.Write(vbCrLf)
        hasWrittenHeader = True
    End Sub

    ''' <summary>
    ''' Prints a rule line, then vals as an ordinary row.
    ''' </summary>
    Public Sub Total(ByVal ParamArray vals As Object())

        Console.Write(vbCrLf)
        Console.Write(New String("_"c, 80))
        Console.Write(vbCrLf)
        Write(vals)
    End Sub
    ''' <summary>
    ''' Prints vals as a row followed by an asterisk line.
    ''' </summary>
    Public Sub Heading(ByVal ParamArray vals As Object())
        Console.WriteLine()
        Write(vals)
        Console.Write(New String("*"c, 80))
        Console.Write(vbCrLf)
    End Sub
    ''' <summary>
    ''' Values map to columns by position. Fewer values leave the remaining columns unprinted, and
    ''' more values than columns make Columns(i) throw.
    ''' </summary>
    Public Sub Write(ByVal ParamArray vals As Object())

        If Not hasWrittenHeader Then
            WriteHeader()
        End If

        Dim vv As New List(Of Object)(vals)


        For i = 0 To vv.Count - 1 Step 1


            Dim v As Object = vv.Item(i)
            Dim col As ConsoleTableBuilderColumn = Columns(i)

            Dim vstr As String
            vstr = ""

            If v Is Nothing Then
                vstr = ""
            Else
                vstr = String.Format(col.FormatString, v)
            End If

            Dim colLength As Integer = col.Length

            ' The first column gives up width for the indent. With Length 10 and depth 2,
            ' colLength is 6 and the prefix is "....", so "abcdefgh" prints as "....abcdef", still
            ' 10 characters.
            If i = 0 Then
                colLength = Math.Max(0, colLength - ((SectionCounter) * 2))
            End If


            If vstr.Length > colLength Then vstr = vstr.Substring(0, colLength)


            Dim prefix As String


            If i = 0 Then
                prefix = New String("."c, SectionCounter * 2)
            Else
                prefix = ""
            End If

            Dim filler As String

            If colLength - vstr.Length = 0 Then
                filler = ""
            Else
                filler = New String(" "c, colLength - vstr.Length)
            End If
            If col.Alignment = ConsoleTextColumnAlignment.Right Then
                vstr = prefix & filler & vstr
            Else
                vstr = prefix & vstr & filler
            End If

            Console.Write("{0} | ", vstr)
        Next

        Console.Write(vbCrLf)

    End Sub

End Class

''' <summary>
''' Split prints the time since the previous split, or since zero for the first one, then records
''' the current elapsed time. Total prints elapsed time without stopping.
''' </summary>
Public Class SplitStopWatch
    Inherits Stopwatch

    Private _split As TimeSpan
    Public Sub Split(Optional ByVal label As String = Nothing)
        Dim t As TimeSpan = Me.Elapsed - _split
        _split = Me.Elapsed

        Console.WriteLine("Split [{1}] {0} ms ", t.TotalMilliseconds, label)
    End Sub
    Public Sub Total()
        Console.WriteLine("Total {0} ms ", Me.Elapsed.TotalMilliseconds)
    End Sub

End Class
