' Batch task that recalculates suggested order values, without refreshing stock levels, for stock
' items with neither SERVICEITEM nor NSIITEM set whose last sale was more than 27 days ago.
Imports melredor.Queries

Namespace Stock.Forecasting
    Public Class UpdateForecastNotSoldThisMonthDataTask
        Inherits DataTask(Of Stmaster)

        Public Overrides ReadOnly Property TaskName As String
            Get
                Return "Demand Forecast"
            End Get
        End Property

        Protected Overrides Function CreateMelreDorQuery(ddx As MelreDorContext) As MelreDorQuery(Of Stmaster)
            Dim q As New MelreDorQuery(Of Stmaster)(ddx)
            q.AddWhere("SERVICEITEM", False)
            q.AddWhere("NSIITEM", False)
            ' A DATESOLD in year 1 becomes NULL, and NULL > 27 is not true, so never-sold items
            ' are left out. An item sold 28 days ago passes; one sold 27 days ago does not.
            q.AddCustomWhere("iif(Extract(YEAR FROM DATESOLD) = 1, NULL, (CAST('TODAY' AS DATE) - DATESOLD)) > 27")

            Return q
        End Function

        Protected Overrides Sub Process(itm As Stmaster, ddx As MelreDorContext)
            itm._ddx = ddx
            itm.UpdateSuggested(ddx, Nothing, Nothing, 0, Nothing)
        End Sub
    End Class
End Namespace
