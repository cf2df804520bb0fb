''' <summary>
''' Lays out rows of values as fixed-width text columns separated by " | ", sending all text through
''' a replaceable IStringWriter: the console by default, or an event that hands each piece to the
''' caller. The constructor makes one column per header name, sized to that name's length. The
''' setters and AutoFitColumns then adjust width, alignment and format by column name or position.
''' The first Write prints a header block once, unless suppressHeader was set true before it.
''' BeginSection and EndSection move a counter that indents the first column by two spaces per
''' level.
''' </summary>
Public Class ConsoleTableBuilder

    Private Class ConsoleTableBuilderColumn
        Public Property Name As String
        Public Property Length As Integer
        Public Property Alignment As ConsoleTextColumnAlignment = ConsoleTextColumnAlignment.Right
        ''' <summary>
        ''' A composite format with one placeholder. setColumnSettings turns a bare specifier such
        ''' as "N2" into "{0:N2}".
        ''' </summary>
        Public Property FormatString As String = "{0}"

    End Class
    Public Enum ConsoleTextColumnAlignment
        Left
        Right
    End Enum
    Public Interface IStringWriter
        Sub Write(ByVal s As String)
        Sub Write(ByVal fmt As String, ByVal arg0 As Object)

    End Interface

    Public Class ConsoleWriter
        Implements IStringWriter

        Public Sub Write(s As String) Implements IStringWriter.Write
            Console.Write(s)
        End Sub

        Public Sub Write(fmt As String, arg0 As Object) Implements IStringWriter.Write
            Console.Write(fmt, arg0)
        End Sub
    End Class
    Public Class CallbackWriter
        Implements IStringWriter

        Public Event NewOutput(ByVal s As String)

        Public Sub Write(s As String) Implements IStringWriter.Write
            RaiseEvent NewOutput(s)
        End Sub

        Public Sub Write(fmt As String, arg0 As Object) Implements IStringWriter.Write
            RaiseEvent NewOutput(String.Format(fmt, arg0))
        End Sub
    End Class

    ''' <summary>
    ''' Nesting depth for Write. Each level adds two leading spaces to the first column and takes
    ''' the same width from its value.
    ''' </summary>
    Private SectionCounter As Integer = 0
    Public Sub BeginSection()
        SectionCounter += 1
    End Sub
    Public Sub EndSection()
        SectionCounter -= 1
    End Sub
    Private Columns As New List(Of ConsoleTableBuilderColumn)
    ''' <summary>
    ''' Each name becomes a column whose starting width is the name's length. Duplicate names are
    ''' kept, and the by-name setters then change every match.
    ''' </summary>
    Sub New(ByVal ParamArray colmn As String())
        For Each col As String In colmn
            Dim c As New ConsoleTableBuilderColumn With {
                                    .Name = col,
                                    .Length = col.Length
                                    }
            Columns.Add(c)
        Next
        Writer = New ConsoleWriter()
    End Sub
    Private hasWrittenHeader As Boolean = False

    ''' <summary>
    ''' Reads and writes the same flag that WriteHeader sets. Setting it true before the first Write
    ''' skips the header. Setting it false later makes the next Write print the header again.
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
    ''' A name that matches no column is ignored without error.
    ''' </summary>
    Public Sub setColumnWidth(ByVal colname As String, ByVal width As Integer)
        For Each col As ConsoleTableBuilderColumn In Columns
            If col.Name = colname Then
                col.Length = width
            End If
        Next
    End Sub
    Public Sub setColumnAlignment(ByVal colname As String, ByVal align As ConsoleTextColumnAlignment)
        For Each col As ConsoleTableBuilderColumn In Columns
            If col.Name = colname Then
                col.Alignment = align
            End If
        Next
    End Sub

    Public Sub setColumnSettings(ByVal colname As String,
                                 Optional ByVal width As Integer? = Nothing,
                                 Optional ByVal align As ConsoleTextColumnAlignment = ConsoleTextColumnAlignment.Left,
                                 Optional ByVal FormatString As String = Nothing
                                 )
        For Each col As ConsoleTableBuilderColumn In Columns
            If col.Name = colname Then
                If width.HasValue Then col.Length = width.Value
                If FormatString IsNot Nothing Then col.FormatString = "{0:" & FormatString & "}"
                ' Alignment is always assigned and defaults to Left when omitted, so this call
                ' also resets a right-aligned column.
                col.Alignment = align
            End If
        Next
    End Sub

    Private Sub WriteHeader()
        ' The rule is always 80 characters, whatever the total column width.
        Writer.Write(New String("_", 80))
        Writer.Write(Environment.NewLine)
        For Each c As ConsoleTableBuilderColumn In Columns
            ' "{0,N}" right-aligns each name in its width. A name wider than the column is not
            ' cut, so the header can be wider than the data rows.
            Writer.Write("{0," + c.Length.ToString + "} | ", c.Name)
        Next
        Writer.Write(Environment.NewLine)
        Writer.Write(New String("-", 80))
        Writer.Write(Environment.NewLine)
        hasWrittenHeader = True
    End Sub
    Public Sub Total(ByVal ParamArray vals As Object())
        ' The rule is followed by a line break, so the header or the values that follow start on
        ' their own line.
        Writer.Write(New String("_", 80))
        Writer.Write(Environment.NewLine)
        Write(vals)
    End Sub
    ''' <summary>
    ''' Prints a blank line, then the values as an ordinary row (with the header first if it is
    ''' still due), then a line of asterisks.
    ''' </summary>
    Public Sub Heading(ByVal ParamArray vals As Object())
        Writer.Write(Environment.NewLine)
        Write(vals)
        Writer.Write(New String("*", 80))
        Writer.Write(Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Widens columns only, never narrows them. Values map to columns by position, so more values
    ''' than columns fail at Columns(c).
    ''' </summary>
    Public Sub AutoFitColumns(ByVal ParamArray vals As Object())
        Dim vallist As New List(Of Object)(vals)
        For c As Integer = 0 To vallist.Count - 1
            Dim obj As Object = vallist(c)
            Dim col As ConsoleTableBuilderColumn = Columns(c)
            Dim s As String = ""
            If obj Is Nothing Then
                s = ""
            Else
                s = String.Format(col.FormatString, obj)
            End If
            ' For example, a column "id" of width 2 given 12345 becomes width 5.
            If s.Length > col.Length Then col.Length = s.Length
        Next
    End Sub

    Public Sub Write(ByVal ParamArray vals As Object())
        If hasWrittenHeader = False Then
            WriteHeader()
        End If
        Dim vallist As New List(Of Object)(vals)
        For c As Integer = 0 To vallist.Count - 1
            Dim obj As Object = vallist(c)
            Dim col As ConsoleTableBuilderColumn = Columns(c)
            Dim s As String = ""
            If obj Is Nothing Then
                s = ""
            Else
                s = String.Format(col.FormatString, obj)
            End If
            ' The first column loses the indent's width, so the indented value still fits.
            Dim maxlen As Integer = If(c = 0, Math.Max(0, col.Length - (SectionCounter * 2)), col.Length)
            If s.Length > maxlen Then s = s.Substring(0, maxlen)
            Dim padstr As String

            ' Compares against the full width, so a first-column value that exactly fills it gets
            ' no padding even when indented.
            If col.Length - s.Length = 0 Then
                padstr = ""
            ElseIf c = 0 Then
                ' For example, width 10, depth 1 and "abc" give 10-3-2=5 spaces, plus the 2-space
                ' indent, for 10 in total.
                padstr = New String(" ", Math.Max(0, col.Length - s.Length - (SectionCounter * 2)))
            Else
                padstr = New String(" ", col.Length - s.Length)
            End If
            Dim padbegin As String = ""
            If c = 0 Then
                ' The indent goes before both alignments, so it always sits at the far left of the
                ' cell.
                padbegin = New String(" ", SectionCounter * 2)
            End If
            If col.Alignment = ConsoleTextColumnAlignment.Right Then
                s = padbegin + padstr + s
            Else
                s = padbegin + s + padstr
            End If
            Writer.Write("{0} | ", s)
        Next
        Writer.Write(Environment.NewLine)
    End Sub
    ''' <summary>
    ''' Public and replaceable at any time. Every output method writes through it, so it must not be
    ''' Nothing.
    ''' </summary>
    Public Writer As IStringWriter
End Class
