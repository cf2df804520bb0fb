' Simple exponential smoothing over Datapoints. The constructor stores alpha and fills each
' point's Forecast from the point before it, and Extend appends one more point built from the last
' point. Each point's X must equal its position in the list, because lookups use values(X - 1).
Namespace Stock.Forecasting
    Public Class ExponentialSmoothing
        Private _alpha As Decimal

        ''' <summary>
        ''' With alpha 0.5 and Y values 10 and 20, point 0 gets 10 (its own Y) and point 1 gets 10 +
        ''' 0.5 × (10 − 10) = 10. A third point, or Extend, would get 10 + 0.5 × (20 − 10) = 15.
        ''' </summary>
        Public Sub New(values As List(Of Datapoint), Alpha As Decimal)
            _alpha = Alpha
            Calc(values)
        End Sub

        Public Sub Extend(points As List(Of Datapoint), n As Integer)
            ' The new X is the current count, so Solve reads the last existing point; the list
            ' must hold at least one point.
            Dim p As Datapoint = New Datapoint(points.Count, 0)
            p.Y = Solve(points, p.X)
            p.Forecast = p.Y
            p.X_Label = $"P{n}"


            points.Add(p)
        End Sub

        ' calculate forecast value
        ' N indicates which sale you want forecast for i.e calculating forecast of sale number 4
        Private Function Solve(values As List(Of Datapoint), N As Integer) As Decimal
            Dim Sales As Decimal
            Dim Forecast As Decimal
            Sales = values(N - 1).Y
            Forecast = values(N - 1).Forecast
            Solve = Forecast + _alpha * (Sales - Forecast)
        End Function

        ' calculate all the forecast values
        Private Sub Calc(values As List(Of Datapoint))
            Dim N As Integer = 0
            Dim Sales As Decimal
            Dim Forecast As Decimal
            For Each idp In values
                If idp.X = 0 Then
                    idp.Forecast = idp.Y
                Else
                    Sales = values(idp.X - 1).Y
                    Forecast = values(idp.X - 1).Forecast
                    idp.Forecast = Forecast + _alpha * (Sales - Forecast)
                End If
                N = N + 1
            Next
        End Sub

    End Class
End Namespace
