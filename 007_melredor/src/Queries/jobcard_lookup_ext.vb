' Adds computed turnaround, work-duration and balance values to a job card lookup row. Turnaround
' runs from datein to datecompleted, and work duration runs from datestart to datecompleted. Each
' helper returns Nothing when either date is missing, and the public properties pass that through.
Namespace Queries
Public Class jobcard_lookup_ext : Inherits jobcard_lookup

    Private Function getTime2Complete() As TimeSpan?

        Dim ret As New TimeSpan?
        If Not (Me.datecompleted Is Nothing OrElse Me.datein Is Nothing) Then
            ' Any failure in the subtraction or conversion is swallowed, leaving the result
            ' Nothing.
            Try
                Dim td As TimeSpan? = Me.datecompleted - Me.datein
                ret = CType(td, TimeSpan)
                Return ret
            Catch ex As Exception

            End Try

        End If

        Return ret

    End Function

    Public ReadOnly Property Time2CompleteDays As Integer?
        Get
            Dim t As TimeSpan? = getTime2Complete()
            If Not t Is Nothing Then
                ' Days truncates, so 1 day 23 hours gives 1.
                Return CType(t, TimeSpan).Days
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property Time2CompleteHours As Integer?
        Get
            Dim t As TimeSpan? = getTime2Complete()
            If Not t Is Nothing Then
                ' CInt rounds half to even, so 36.5 hours gives 36 and 37.5 gives 38.
                Return CInt(CType(t, TimeSpan).TotalHours)
            End If
            Return Nothing
        End Get
    End Property

    Private Function GetWorkDuration() As TimeSpan?

        Dim ret As New TimeSpan?
        If Not (Me.datecompleted Is Nothing OrElse Me.datestart Is Nothing) Then
            Try
                Dim td As TimeSpan? = Me.datecompleted - Me.datestart
                ret = CType(td, TimeSpan)
                Return ret
            Catch ex As Exception

            End Try

        End If

        Return ret

    End Function
    Public ReadOnly Property WorkDuration As String
        Get
            Dim t As TimeSpan? = GetWorkDuration()
            If Not t Is Nothing Then
                ' For example, 1 day 2 hours 5 minutes formats as "1D 02:05", and seconds are
                ' dropped.
                Return String.Format("{0}D {1:00}:{2:00}", t.Value.Days, t.Value.Hours, t.Value.Minutes)
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property WorkDurationHours As Integer?
        Get
            Dim t As TimeSpan? = GetWorkDuration()
            If Not t Is Nothing Then
                Return CInt(CType(t, TimeSpan).TotalHours)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Balance As Decimal
        Get
            ' The amount still owed, for example a total_inc of 500 with 200 paid gives 300.
            Return Me.total_inc - Me.deposit_amount_paid
        End Get
    End Property

End Class
End Namespace
