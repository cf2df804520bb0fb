' Computes sales trends per customer over a date range, by default the last twelve whole months.
' Run queries the distinct customers invoiced between StartDate and EndDate and queues them for
' the base task, then ProduceItem turns one customer number into a Result. Each Result comes from
' monthly sales data with least-squares fits over the last 3, the last 6 and all months, plus
' matching averages. The task is marked read-only.
Imports melredor.Stock.Forecasting
Imports melredor.utils.ApplicationUtils
Imports AppCore
Imports DataSchema

''' <summary>
''' Gets some key stats on the growth of all customers
''' </summary>
''' <remarks></remarks>
Public Class CustomerGrowthCalculator
    Inherits MultiConsumerTaskWithDBAndResult(Of Integer, CustomerGrowthCalculator.Result)

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Customer Growth"
        End Get
    End Property

    Public Property EndDate As Date
    Public Property StartDate As Date

    Public Sub New()
        MyBase.New()
        IsReadOnly = True
        PresetDateRange12Months()
    End Sub

    Public Overrides Sub Run(ByVal ddx As MelreDorContext)
        Dim customers = ddx.getSQLScalarValuesInteger("select distinct custno from inv_invoice WHERE INVOICEDATE >= @fromdate AND INVOICEDATE <= @todate", New With {.fromdate = StartDate, .todate = EndDate})
        AddRange(customers, True)
        MyBase.Run(ddx)
    End Sub

    Public Sub PresetDateRange12Months()
        ' EndDate is the last day of the month before today's month. StartDate is the first day of
        ' the month eleven months before EndDate's month, giving twelve whole months ending the
        ' day before the current month began.
        EndDate = DateFirstDayOfMonth(Date.Today).AddDays(-1)
        StartDate = DateFirstDayOfMonth(EndDate).AddMonths(-11)
    End Sub

    Public Class Result
        Public Property customerno As Integer
        Public Property growth_12m As Decimal
        Public Property growth_6m As Decimal
        Public Property growth_3m As Decimal
        Public Property avg_12m As Decimal
        Public Property avg_6m As Decimal
        Public Property avg_3m As Decimal

        ''' <summary>
        ''' Passes the 12-month and 6-month averages to PercentageChange in that order.
        ''' </summary>
        Public ReadOnly Property AvgChange12_6 As Decimal
            Get
                Return PercentageChange(avg_12m, avg_6m)
            End Get
        End Property

        Public ReadOnly Property AvgChange6_3 As Decimal
            Get
                Return PercentageChange(avg_6m, avg_3m)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Fetches the customer's monthly sales for the range, fills gaps, and sorts by X before
    ''' applying month labels starting from StartDate.
    ''' </summary>
    Public Function GetData(ByVal ddx As MelreDorContext, customerno As Integer) As DatapointList
        GetData = Data.SalesDataForPeriodPerMonthPerCustomer(ddx, Me.StartDate, Me.EndDate, customerno)
        GetData.FillGaps(11)
        GetData.SortByX()
        GetData.FillXLabelMonths(Me.StartDate)
        GetData.Enhance()
    End Function

    Public Function ResultFromData(ByVal customerno As Integer, ByVal data As DatapointList) As Result
        ' Empty data is rejected up front, because the averages below would fail on an empty
        ' sequence.
        If data.Count = 0 Then Throw New Exception("Data blanks not filled")

        ' Three fits are made, over the last 3 points, the last 6 points and all points. The loop
        ' then stores each fit's value at every point's X.
        Dim l3m As New LeastSquares(data.LastN(3))
        Dim l6m As New LeastSquares(data.LastN(6))
        Dim l12m As New LeastSquares(data)

        For Each i In data
            i.Forecast = l12m.Solve(i.X)
            i.Forecast2 = l6m.Solve(i.X)
            i.Forecast3 = l3m.Solve(i.X)
        Next

        ResultFromData = New Result
        ResultFromData.customerno = customerno
        ' Growth is each fit's slope M, rounded to whole units per X step.
        ResultFromData.growth_3m = Math.Round(l3m.M, 0)
        ResultFromData.growth_6m = Math.Round(l6m.M, 0)
        ResultFromData.growth_12m = Math.Round(l12m.M, 0)

        ResultFromData.avg_3m = Math.Round(data.LastN(3).Average(Function(a) a.Sales_Value), 0)
        ResultFromData.avg_6m = Math.Round(data.LastN(6).Average(Function(a) a.Sales_Value), 0)
        ResultFromData.avg_12m = Math.Round(data.Average(Function(a) a.Sales_Value), 0)

    End Function

    Public Overrides Function ProduceItem(ByVal ddx As MelreDorContext, customerno As Integer) As CustomerGrowthCalculator.Result
        Dim data = GetData(ddx, customerno)
        Return ResultFromData(customerno, data)
    End Function

End Class
