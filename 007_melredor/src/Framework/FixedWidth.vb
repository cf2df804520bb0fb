Imports System.Globalization
Imports System.Reflection
Imports System.Text

''' <summary>
''' Places a property in a fixed-width line: columns startcol to endcol, counted from 1, both
''' included. DateFormat is the text form of a date column.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class FixedWidthAttribute
    Inherits Attribute

    Public ReadOnly StartCol As Integer
    Public ReadOnly EndCol As Integer
    Public Property DateFormat As String = "yyyyMMdd"

    Public Sub New(startcol As Integer, endcol As Integer)
        Me.StartCol = startcol
        Me.EndCol = endcol
    End Sub

    Public ReadOnly Property Width As Integer
        Get
            Return EndCol - StartCol + 1
        End Get
    End Property
End Class

''' <summary>
''' A record of a fixed-width file (ACB bank files): Parse fills the FixedWidth properties from a
''' line and ToString writes them back. Text is left-aligned and space-filled, numbers are
''' right-aligned and zero-filled, and Decimal amounts are whole cents.
''' </summary>
Public MustInherit Class FixedWidthLineBase

    Private Function Columns() As IEnumerable(Of KeyValuePair(Of PropertyInfo, FixedWidthAttribute))
        Return From p In Me.GetType.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
               Let a = p.GetCustomAttribute(Of FixedWidthAttribute)()
               Where a IsNot Nothing
               Order By a.StartCol
               Select New KeyValuePair(Of PropertyInfo, FixedWidthAttribute)(p, a)
    End Function

    ''' <summary>
    ''' Sets every FixedWidth property from its columns; a line too short leaves blank text and zero
    ''' numbers for the missing columns.
    ''' </summary>
    Public Sub Parse(line As String)
        For Each c In Columns()
            Dim a As FixedWidthAttribute = c.Value
            Dim raw As String = ""
            If line.Length >= a.StartCol Then raw = line.Substring(a.StartCol - 1, Math.Min(a.Width, line.Length - a.StartCol + 1))
            Dim pt As Type = c.Key.PropertyType
            Dim value As Object
            If pt Is GetType(String) Then
                value = raw.TrimEnd()
            ElseIf pt Is GetType(Date) Then
                value = If(raw.Trim.Length = 0, Date.MinValue, Date.ParseExact(raw.Trim, a.DateFormat, CultureInfo.InvariantCulture))
            ElseIf pt Is GetType(Decimal) Then
                value = If(raw.Trim.Length = 0, 0D, Decimal.Parse(raw.Trim, CultureInfo.InvariantCulture) / 100D)
            Else
                value = Convert.ChangeType(If(raw.Trim.Length = 0, "0", raw.Trim), pt, CultureInfo.InvariantCulture)
            End If
            c.Key.SetValue(Me, value, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' The record as one line, each column padded or cut to its width.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        For Each c In Columns()
            Dim a As FixedWidthAttribute = c.Value
            Dim v As Object = c.Key.GetValue(Me, Nothing)
            Dim text As String
            If sb.Length < a.StartCol - 1 Then sb.Append(" "c, a.StartCol - 1 - sb.Length)
            If TypeOf v Is Date Then
                text = CDate(v).ToString(a.DateFormat, CultureInfo.InvariantCulture)
            ElseIf TypeOf v Is Decimal Then
                text = Math.Round(CDec(v) * 100D, 0, MidpointRounding.AwayFromZero).ToString("0", CultureInfo.InvariantCulture).PadLeft(a.Width, "0"c)
            ElseIf v IsNot Nothing AndAlso Not TypeOf v Is String Then
                text = Convert.ToString(v, CultureInfo.InvariantCulture).PadLeft(a.Width, "0"c)
            Else
                text = If(CStr(v), "").PadRight(a.Width)
            End If
            If text.Length > a.Width Then text = text.Substring(0, a.Width)
            sb.Append(text)
        Next
        Return sb.ToString
    End Function

End Class
