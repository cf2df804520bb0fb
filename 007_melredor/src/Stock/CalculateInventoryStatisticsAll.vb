' Computes inventory statistics for each stock number given to ProduceItem by delegating to
' StMasterStatic.CalculateInventoryStatistics, with an optional warehouse restriction.
Namespace Stock
Public Class CalculateInventoryStatisticsAll
    Inherits MultiConsumerTaskWithDBAndResult(Of Integer, StMasterStatic.InventoryStatistics)

    ''' <summary>
    ''' Passed unchanged as the warehouse argument of each calculation; the constructor starts it as
    ''' Nothing.
    ''' </summary>
    Public Property warehouseno As Integer?
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Inventory Stats"
        End Get
    End Property

    Public Sub New()
        warehouseno = Nothing
        Me.IsReadOnly = False
    End Sub

    Public Overrides Function ProduceItem(ddx As MelreDorContext, stockno As Integer) As StMasterStatic.InventoryStatistics
        Return StMasterStatic.CalculateInventoryStatistics(ddx, stockno, warehouseno, Nothing)
    End Function
End Class
End Namespace
