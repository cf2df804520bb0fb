' Batch task that walks every stock item with neither SERVICEITEM nor NSIITEM set, in ascending
' stock number order. For each item it first refreshes stock levels and then refreshes suggested
' order values, through the item's own methods.
Imports melredor.Queries

Namespace Stock.Forecasting
    Public Class DemandForecastDataTask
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
            q.AddOrderBy("stockno asc")

            Return q
        End Function

        Protected Overrides Sub Process(itm As Stmaster, ddx As MelreDorContext)
            ' The item is handed the running context before its update methods are called.
            itm._ddx = ddx
            itm.UpdateStockLevels(ddx, False, Nothing)
            itm.UpdateSuggested(ddx, Nothing, Nothing, 0, Nothing)

        End Sub
    End Class
End Namespace
