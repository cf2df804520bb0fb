' Fits a straight line y = M·x + C by ordinary least squares to the points not flagged as
' outliers. It then writes the line's value into Forecast on every point, outliers included, and
' R2 measures the fit over the non-outliers only. Extend and Extend2 append future points along
' the line, labelled P1, P2 and so on.
Namespace Stock.Forecasting
    Public Class LeastSquares
        Public Property R2 As Decimal

        Public Sub New(ByVal points As IEnumerable(Of Datapoint))
            Me.CalculateCoefficients(points)
        End Sub

        Public Function Extend(points As List(Of Datapoint), n As Integer) As Datapoint ' a future month
            Dim p As Datapoint = Nothing
            ' X is n steps past the last index of the list as it stands at this call. The value is
            ' rounded to 2 places; a negative value keeps its sign in Forecast, but Y is floored
            ' at 0.
            p = New Datapoint(points.Count - 1 + n, 0) ' a future month
            Dim value As Decimal = Me.Solve(p.X) ' calculate a future forecast
            value = System.Math.Round(value, 2) ' and its probably a decimal
            If value < 0 Then
                p.Y = 0
                p.Forecast = value
            Else
                p.Y = value
                p.Forecast = value
            End If
            p.X_Label = $"P{n}" ' label of a future month
            points.Add(p)

            Return p
        End Function

        Public Function Extend2(points As List(Of Datapoint), nt As Integer) As List(Of Datapoint) ' a future month
            Dim ll As New List(Of Datapoint)
            Dim value As Decimal

            ' start is fixed before the loop, so the appended points take consecutive X values
            ' from start + 1 to start + nt even though points grows inside the loop.
            Dim start As Integer = points.Count - 1
            For n As Integer = 1 To nt
                Dim p As Datapoint = New Datapoint(start + n, 0) ' a future month
                value = Me.Solve(p.X) ' calculate a future forecast
                value = System.Math.Round(value, 2) ' and its probably a decimal

                If value < 0 Then
                    p.Y = 0
                    p.Forecast = value
                Else
                    p.Y = value
                    p.Forecast = value
                End If
                p.X_Label = $"P{n}" ' label of a future month
                points.Add(p)
                ll.Add(p)
            Next

            Return ll
        End Function

        Private Sub CalculateCoefficients(ByVal points As IEnumerable(Of Datapoint))
            Dim pointsOlt As IEnumerable(Of Datapoint) = points
            ' This is a deferred query, so it is filtered on IsOutlier again each time it is
            ' enumerated below.
            points = (
                From p In points
                Where Not p.IsOutlier
            )
            Dim count As Integer = points.Count
            ' Example with points (0,2), (1,4) and (2,6): xsum 3, ysum 12, x2sum 5, xysum 16, and
            ' the denominator is 3×5 − 9 = 6. That gives C = (−48 + 60)/6 = 2 and M = (−36 + 48)/6
            ' = 2. The X values must not all be equal, or the shared denominator is 0.
            If (count >= 2) Then

                Dim xsum As Decimal = CDec(points.Sum(Function(point) point.X))
                Dim ysum As Decimal = points.Sum(Function(point) point.Y)

                Dim x2sum As Decimal = points.Sum(Function(point) CDec(point.X) * CDec(point.X))
                Dim xysum As Decimal = points.Sum(Function(point) point.X * point.Y)
                Me.C = (-xsum * xysum + x2sum * ysum) / (count * x2sum - xsum * xsum)
                Me.M = (-xsum * ysum + count * xysum) / (count * x2sum - xsum * xsum)
            Else
                ' With fewer than two usable points the line is flat at 0, so every forecast
                ' becomes 0.
                Me.C = 0
                Me.M = 0

            End If

            For Each item As Datapoint In points
                item.Forecast = Me.Solve(item.X)
                ' CalcStats runs only for non-outliers and only after Forecast is set; the R2 sums
                ' below rely on the Err it leaves.
                item.CalcStats()
            Next

            ' R2 is 1 minus the squared Err (as set by CalcStats) over the sum of squared deviations
            ' of Y from its mean. When every Y is equal, R2 is set to -1 instead of dividing by zero.
            Dim ymean As Decimal = If(count > 0, points.Sum(Function(point) point.Y) / count, 0D)
            Dim ssrsum As Decimal = points.Sum(Function(point) (point.Y - ymean) * (point.Y - ymean))
            Dim sstsum As Decimal = points.Sum(Function(point) point.Err * point.Err)

            If ssrsum = 0 Then
                Me.R2 = (-1)
            Else
                Me.R2 = 1 - sstsum / ssrsum

            End If

            ' Outliers took no part in the fit, but they still receive a forecast from the fitted
            ' line.
            For Each item As Datapoint In pointsOlt
                item.Forecast = Me.Solve(item.X)
            Next

        End Sub

        Public Function Solve(ByVal x As Decimal) As Decimal
            Return Me.M * x + Me.C
        End Function

        ''' <summary>
        ''' Slope; the private setter means only CalculateCoefficients changes it.
        ''' </summary>
        Public Property M As Decimal
            Get
                Return m_M
            End Get
            Private Set(ByVal value As Decimal)
                m_M = value
            End Set
        End Property
        Private m_M As Decimal

        ''' <summary>
        ''' Intercept; likewise set only by CalculateCoefficients.
        ''' </summary>
        Public Property C As Decimal
            Get
                Return m_C
            End Get
            Private Set(ByVal value As Decimal)
                m_C = value
            End Set
        End Property
        Private m_C As Decimal

    End Class

End Namespace
