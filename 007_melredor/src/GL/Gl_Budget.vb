' Adds to a budget row for one account and month a display-only actual figure, the percentage gap
' between actual and target, and comparisons of the row's year and month against dates.
' Comparisons ignore the day, so a row counts as starting on the first of its month.
Namespace GL
Public Class Gl_Budget
    Inherits DD.GL.Gl_Budget

    Public Property Actual As Decimal 'use TOTAL column
    ''' <summary>
    ''' Returns 0 when either Actual or target is zero; otherwise it returns the truncated, unsigned
    ''' gap: actual 75 on target 100 gives 25, and actual 130 gives -30, reported as 30.
    ''' </summary>
    Public ReadOnly Property PercentageDiff As Decimal
        Get
            Dim result As Decimal = 0
            If Me.Actual = 0 And Me.target = 0 Then
                Return 0
            ElseIf Me.Actual = 0 And Me.target <> 0 Then
                Return 0
            ElseIf Me.target = 0 Then
                Return 0
            End If
            result = (1 - (Me.Actual / Me.target)) * 100

            Return Math.Abs(Math.Truncate(result))
        End Get
    End Property
    Public Property AccountDescr As String = ""
    Public Property Summary As sGLaccount
    Public Property Selected As Boolean = False

    ''' <summary>
    ''' Only year and month are compared, so a row in the same month as d is not before d but is
    ''' before-or-on it.
    ''' </summary>
    Function BeforeDate(d As Date) As Boolean
        If Me.year_ < d.Year Or (Me.year_ = d.Year And Me.month_ < d.Month) Then Return True
        Return False
    End Function
    Function BeforeOrOnDate(d As Date) As Boolean
        If Me.year_ < d.Year Or (Me.year_ = d.Year And Me.month_ <= d.Month) Then Return True
        Return False
    End Function


    Public ReadOnly Property Datum As Date
        Get
            Return DateSerial(Me.year_, Me.month_, 1)
        End Get
    End Property

    Public ReadOnly Property DatumString As String
        Get
            Return String.Format("{0:MMM yyyy}", Datum)
        End Get
    End Property


    ''' <summary>
    ''' Being the negation of BeforeDate, this is also true for a row in the same month as d.
    ''' </summary>
    Function AfterDate(d As Date) As Boolean
        Return Not BeforeDate(d)
    End Function

    Public ReadOnly Property IsInPast As Boolean
        Get
            If Me.year_ < Date.Today.Year Or (Me.year_ = Date.Today.Year And Me.month_ < Date.Today.Month) Then Return True
            Return False
        End Get
    End Property


End Class

End Namespace
