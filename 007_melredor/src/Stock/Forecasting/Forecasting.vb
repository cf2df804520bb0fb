Namespace Stock.Forecasting

    Public Class Datapoint
        Public Property X As Integer
        Public Property Y As Decimal
        Public Property Err As Decimal
        Public Property ErrPerc As Decimal
        Public Property ErrPercAbs As Decimal
        Public Property Forecast As Decimal
        Public Property Forecast2 As Decimal
        Public Property Forecast3 As Decimal
        Public Property X_Label As String
        Public Property Avg As Decimal
        Public Property StandardDeviation As Decimal
        Public Property StandardDeviationTop As Decimal
        Public Property StandardDeviationBottom As Decimal
        Public Property IsOutlier As Boolean
        Public Property Datum As Date

        'Sales
        Public Property Sales_Units As Decimal
        Public Property Sales_Value As Decimal
        Public Property Sales_Profit As Decimal

        'Purchases
        Public Property Purchase_Units As Decimal
        Public Property Purchase_Value As Decimal

        Public Shared Function AvgErrorAbs(points As List(Of Datapoint)) As Decimal
            AvgError(points) ' recalculates the stats of every point
            Return points.Skip(1).Average(Function(point) point.ErrPercAbs)
        End Function

        Public Shared Sub Show(points As List(Of Datapoint))

            For Each dp In points
                Console.WriteLine(dp)
            Next

        End Sub


        Public Shared Function AvgError(points As List(Of Datapoint)) As Decimal
            'Don't Calculate With The first Point
            ' since the error typical stems from the fact
            'that the forecast is missing and occurs at point 0
            Dim pointsWithoutFirstAndEmptyCategories As New List(Of Datapoint)(points)
            ' RemoveAt(0) throws on an empty list, and with a single point the remaining list is
            ' empty, so Average throws; callers need at least two points.
            pointsWithoutFirstAndEmptyCategories.RemoveAt(0)

            'Recalc
            For Each p In points
                ' Stats are recalculated on every point first because ErrPerc is a stored value
                ' and may not reflect the current Y or Forecast.
                p.CalcStats()
            Next

            ' Signed errors are averaged, so they cancel: +10% and -10% give 0. AvgErrorAbs takes
            ' the mean of the absolute errors over the same points instead.
            Return pointsWithoutFirstAndEmptyCategories.Average(Function(point) point.ErrPerc)
        End Function

        Public Shared Sub ShowStats(points As List(Of Datapoint))

            Console.WriteLine("AvgError: {0:0.00}%", AvgError(points))
            Console.WriteLine("AvgErrorAbs: {0:0.00}%", AvgErrorAbs(points))


        End Sub


        Public Sub New(x As Integer, y As Decimal)
            Me.X = x
            Me.Y = y
        End Sub
        Public Sub CalcStats()
            'Calculate Err
            Me.Err = (Me.Y - Forecast)
            ' With Y = 0 a percentage cannot be divided out. Any nonzero forecast counts Err
            ' itself as the percent, so Forecast 0.5 gives -50 and Forecast 3 gives -300.
            If Me.Y = 0 Then
                'Forecast0 can happen with berechneterbestand maybe?
                'Do we have to cast anything?
                If Me.Y = 0 And Forecast = 0 Then
                    ErrPerc = 0
                Else
                    'If we have to correct this (we have an error) it's 100% error
                    'If we do not have to correct it, no error
                    ErrPerc = Me.Err * 100
                End If
            Else
                ' Y 200 and Forecast 150 give Err 50 and ErrPerc 25.
                ErrPerc = Me.Err / Me.Y * 100
            End If
            'Round For Display
            ErrPerc = Math.Round(ErrPerc, 2)
            ' The absolute value is taken after rounding, so it always equals the displayed
            ' ErrPerc without its sign.
            ErrPercAbs = Math.Abs(ErrPerc)
        End Sub
        Overrides Function ToString() As String
            ' Printing recalculates and overwrites Err and ErrPerc.
            Me.CalcStats()
            Return String.Format("{0}[{5}]x{1:0.00} F:{2:0.00} Err:{3:0.00} Err%:{4}", Me.X, Me.Y, Forecast, Me.Err, Me.ErrPerc, X_Label)
        End Function

        ''' <summary>
        ''' Adds values of two Datapoints together
        ''' </summary>
        Public Sub Add(other As Datapoint)
            Me.Purchase_Units += other.Purchase_Units
            Me.Purchase_Value += other.Purchase_Value
            Me.Sales_Profit += other.Sales_Profit
            Me.Sales_Units += other.Sales_Units
            Me.Sales_Value += other.Sales_Value
            ' Forecast is not summed, so the recalculated error compares the combined Y with this
            ' point's own forecast.
            Me.Y += other.Y
            Me.CalcStats()
        End Sub
    End Class

    Public Class DatapointList : Inherits List(Of Datapoint)

        Private ReadOnly Property points As List(Of Datapoint)
            Get
                Return Me
            End Get
        End Property
        Public Function StandardDeviation() As Decimal
            If Me.Count = 0 Then Return 0
            'first get the average of the whole thing
            Dim pointsVals = From p In points Select p.Y
            Dim pointsValsList = pointsVals.ToList
            Dim average As Decimal = pointsValsList.Average
            'get the variance by summing the square of nums after extracting the mean
            Dim varianceSquare = From num In pointsValsList Select Math.Pow(num - average, 2)
            Dim avg = varianceSquare.Average
            ' This is the population deviation, dividing by N. For Y 2,4,4,4,5,5,7,9 the mean is 5
            ' and the result is 2.
            Return avg ^ 0.5
        End Function
        Public Function Average() As Decimal
            If Me.Count = 0 Then Return 0
            Return points.Average(Function(point) point.Y)
        End Function
        Public Function AverageRounded() As Decimal
            Dim val = AppCore.Utils.SmartRound(Average, 2)
            val = Math.Min(Main.MaxValuePrecisionScale(12, 6), val)
            Return val
        End Function
        Public Sub New()
            MyBase.New
        End Sub
        Public Sub New(ll As IEnumerable(Of Datapoint))
            MyBase.New(ll)
        End Sub
        Public Function WithOutOutliers2xStdDev() As List(Of Datapoint)
            Dim stdDev = StandardDeviation()
            Dim avg = Average()
            ' The bounds are strict. When all Y are equal the deviation is 0 and no point is an
            ' outlier, so all are kept.
            If stdDev = 0 Then Return points.ToList
            Return (From p In points Where p.Y < avg + stdDev * 2 And p.Y > avg - stdDev * 2).ToList
        End Function
        Public Function WithOutOutliers1xStdDev() As List(Of Datapoint)
            Dim stdDev = StandardDeviation()
            Dim avg = Average()
            If stdDev = 0 Then Return points.ToList
            Return (From p In points Where p.Y < avg + stdDev And p.Y > avg - stdDev).ToList
        End Function
        ''' <summary>
        ''' Enhance All datapoints with statistical data like:
        ''' average, standard deviation, is outlier flag
        ''' </summary>
        Public Sub Enhance()
            With Me
                Dim StandardDeviation As Decimal = .StandardDeviation
                Dim Average As Decimal = .Average
                For Each point In Me
                    point.Avg = Average
                    point.StandardDeviation = StandardDeviation
                    point.StandardDeviationTop = Average + StandardDeviation * 2
                    point.StandardDeviationBottom = Average - StandardDeviation * 2

                    ' With a zero deviation IsOutlier is left at whatever it held before. A point
                    ' exactly on a bound counts as an outlier.
                    If StandardDeviation <> 0 Then
                        If point.Y < Average + StandardDeviation * 2 And point.Y > Average - StandardDeviation * 2 Then
                            point.IsOutlier = False
                        Else
                            point.IsOutlier = True
                        End If
                    End If
                Next

            End With

        End Sub
        ''' <summary>
        ''' Fill Gaps in a datapointlist that might occur due to days,weeks or months left out from the orginal set
        ''' When we use a gap filled X series, we can start stats or averaging
        ''' </summary>
        ''' <param name="maxX"></param>
        Public Sub FillGaps(maxX As Integer)
            With Me
                Dim found As Boolean
                ' X from 0 to maxX inclusive is covered. New zero rows are appended at the end, so
                ' the list is unsorted until SortByX runs.
                For i As Integer = 0 To maxX
                    found = False
                    For Each data In Me
                        If data.X = i Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        Dim dp As New Datapoint(i, 0)
                        .Add(dp)
                    End If
                Next
            End With

        End Sub
        Public Sub FillXLabelMonths(fromdate As Date)
            With Me
                For Each data In Me
                    If String.IsNullOrEmpty(data.X_Label) Then
                        Dim newdate = fromdate.AddMonths(data.X)
                        ' Months have no leading zero, so March gives "<year>-3".
                        data.X_Label = String.Format("{0}-{1}", newdate.Year, newdate.Month)
                        data.Datum = newdate 'Also Fill the Datum
                    End If
                Next
            End With
        End Sub
        Public Function LastN(N As Integer) As List(Of Datapoint)
            ' If N exceeds Count, the whole list comes back. Entries are taken in list order, so
            ' sort first.
            Return (From p In Me Skip Me.Count - N Take N).ToList
        End Function
        Public Sub SortByX()
            Dim Sorting = New SortDatapointByX
            Me.Sort(Sorting)
        End Sub


        Public Class SortDatapointByX : Implements IComparer(Of Datapoint)
            Function Compare(A As Datapoint, B As Datapoint) As Integer Implements IComparer(Of Datapoint).Compare
                Return A.X.CompareTo(B.X)
            End Function
        End Class

        Public Function FindX(needle As Datapoint) As Datapoint
            For Each p In Me
                ' Both X and Datum must match. The first match wins.
                If p.X = needle.X And p.Datum = needle.Datum Then
                    Return p
                End If
            Next
            Return Nothing
        End Function

        Public Sub AddMerge(other As DatapointList)
            For Each p As Datapoint In other
                Dim existing = FindX(p)
                If existing Is Nothing Then
                    ' A copy of the point from other is added, so later Add calls on it leave other
                    ' unchanged.
                    Dim copy As New Datapoint(p.X, 0) With {.Datum = p.Datum, .X_Label = p.X_Label, .Forecast = p.Forecast, .IsOutlier = p.IsOutlier}
                    copy.Add(p)
                    Me.Add(copy)
                Else
                    existing.Add(p)
                End If
            Next
            Me.SortByX()
        End Sub

    End Class


End Namespace
