' Turns nested step counts into one overall percentage and message for a maintenance task's
' progress report. BeginLevel pushes a counter, Add raises the current level's expected total, and
' StepOne counts a finished step. StepZero then walks the levels from outermost to innermost,
' placing each inner level's fraction inside the span of its parent's current step. The
' constructor pushes a root level, so StepOne and Add have a level to work on until EndLevel pops
' it.
Namespace brisaVex
Public Class Progressor

    Private _stack As New Stack(Of Count)
    Private _mop As melredor.MaintenanceBase

    Sub New(mop As melredor.MaintenanceBase)
        _mop = mop
        BeginLevel()
    End Sub

    Class Count
        Property TotalCount As Integer = 0
        Property CompletedCount As Integer = 0
        Property LevelName As String
    End Class


    Private Property GlobalCount As Integer = 0
    ReadOnly Property Current As Count
        Get
            If _stack.Count = 0 Then Return Nothing

            Return _stack.Peek
        End Get
    End Property

    Public Sub StepOne(Optional msg As String = "")
        Dim c = Current
        c.CompletedCount += 1
        StepZero(msg)
    End Sub

    Public Sub Add(c As Integer)
        Dim cur = Current
        cur.TotalCount += c
        GlobalCount += c
    End Sub

    Property LastMsg As String = ""
    Sub StepZero(Optional msg As String = "")
        Dim stepsize As Decimal
        Dim x As Decimal
        Dim nextstepsize As Decimal
        Dim c = 1
        ' Stack enumerates top first, so Reverse starts at the outermost level.
        For Each w In _stack.Reverse
            If w.TotalCount = 0 Then
                x = 1
            Else
                ' A level that has completed more steps than were added gives x above 1, which
                ' throws below.
                x = (w.CompletedCount / w.TotalCount)
            End If
            If x > 1 Then
                Throw New Exception()
            End If
            If c = 1 Then
                nextstepsize = x
            Else
                nextstepsize = nextstepsize + x * stepsize
            End If
            'each level is only 95% of its parent level.  this gives you room to
            'grow and fill without prematurely hitting 100%
            stepsize = CDec(Math.Min((w.CompletedCount + 1) / w.TotalCount * 0.95, 1) - CDbl(x))
            c += 1
        Next
        ' With no levels left, the loop never runs and progress is reported as 100.
        If _stack.Count = 0 Then nextstepsize = 1
        nextstepsize = nextstepsize * 100
        Dim outmsg As String
        If Current Is Nothing Then
            outmsg = $"{GlobalCount} of {GlobalCount} {msg}"
        ElseIf Current.LevelName Is Nothing Then
            outmsg = $"{Current.CompletedCount} of {Current.TotalCount} {msg}"
        Else
            outmsg = $"{Current.LevelName} | {Current.CompletedCount} of {Current.TotalCount} : {msg}"
        End If
        _mop.ReportProgress(CInt(nextstepsize), outmsg)
        LastMsg = msg
    End Sub

    Sub BeginLevel(Optional lvlname As String = Nothing)
        Dim c = New Count()
        c.LevelName = lvlname
        _stack.Push(c)
    End Sub
    Sub EndLevel()
        _stack.Pop()
    End Sub

End Class
End Namespace
