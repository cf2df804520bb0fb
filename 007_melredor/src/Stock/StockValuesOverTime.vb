' Builds a time series that compares the GL stock value with the average-cost stock value at a set
' of dates. Callers queue dates with AddLastXDays or AddDateRange, and both of these also mark the
' queue as finished. Run then processes the dates on a single worker through ProduceItem.
' Afterwards it orders the results by date to fill in each record's Movement and to set
' SortedResult.
Namespace Stock

''' <summary>
''' Displays Stock Value (Avg Cost) vs GL Value of Stock Over Time.
''' </summary>
Public Class StockValuesOverTime

    Inherits MultiConsumerTaskWithDBAndResult(Of Date, StockValueAtDate)

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "StockValuesOverTime"
        End Get
    End Property

    Public Sub AddLastXDays(ByVal X As Integer, ByVal interval As Integer)

        Dim date_end As Date = Date.Today
        ' The loop is inclusive, so X+1 dates are queued: X=3 and interval=7 give today and 7, 14
        ' and 21 days back.
        For i = 0 To X
            Dim d As Date = date_end.AddDays(i * (-interval))
            Me.Add(d)
        Next

        ItemQueueFinishedAdding = True

    End Sub

    Public Sub AddDateRange(ByVal date_start As Date, ByVal date_end As Date, ByVal intervaldays As Integer)

        Dim iter As Date = date_start
        ' Both ends are included when the steps land exactly on date_end; intervaldays must be
        ' positive, or iter never passes date_end.
        While (iter <= date_end)
            Me.Add(iter)
            iter = iter.AddDays(intervaldays)
        End While

        ItemQueueFinishedAdding = True

    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        MyBase.IsReadOnly = True
        MyBase.workercount = 1
        MyBase.AutoManageTPS = False
        MyBase.Run(ddx)

        Dim sorted_byDate = From rec In MyBase.ResultValues Order By rec.Datum
        Dim lastDiff As Decimal = 0
        For Each rec In sorted_byDate
            ' Movement is the previous date's difference minus this one. The first date is
            ' compared against 0, so differences of 100 then 130 give movements of -100 and -30.
            rec.Movement = lastDiff - rec.GLAvgDiff
            lastDiff = rec.GLAvgDiff
        Next
        ' The records are class instances, so the Movement values set during the loop are kept
        ' when ToList enumerates the query a second time.
        SortedResult = sorted_byDate.ToList
    End Sub

    Public Property SortedResult As List(Of StockValueAtDate)

    Public Overrides Function ProduceItem(ddx As MelreDorContext, eod As Date) As StockValueAtDate

        Dim progressPercent As Integer = _lastProgressPercent
        Dim progressMsg As String = _lastProgressMsg
        ' Reuses the last reported percentage and message, adding the date and the valuation stage
        ' currently running.
        MyBase.ReportProgress(progressPercent, String.Format("{0} {1:yyyy-MM-dd} GL", progressMsg, eod))
        Dim gl As Decimal = StockValuator.StockValue_GL(ddx, eod)
        Dim avgcost As Decimal = StockValuator.StockValue_AvgCostInStock(ddx, eod, Nothing, Sub(i As Integer, m As String) Me.ReportProgress(progressPercent, String.Format("{0} {1:yyyy-MM-dd} Avg  {2}", progressMsg, eod, m)), cts)
        Return New StockValueAtDate With {.Datum = eod, .GL_Value = gl, .AvgCost_Value = avgcost}

    End Function

    Public Class StockValueAtDate
        Public Property Datum As Date
        Public Property GL_Value As Decimal
        Public Property AvgCost_Value As Decimal
        Public Property Movement As Decimal

        Public ReadOnly Property GLAvgDiff As Decimal
            Get
                Return GL_Value - AvgCost_Value
            End Get
        End Property

        Public ReadOnly Property Display As String
            Get
                Return String.Format("{0:dd/MM/yyyy} Diff:{1:n2} Movement:{2}", Datum, GLAvgDiff, Movement)
            End Get
        End Property
    End Class

End Class

End Namespace
