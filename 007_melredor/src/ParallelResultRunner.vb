''' <summary>
''' Result-producing task whose ProduceItem returns whatever the constructor's delegate returns; the
''' base class collects and announces the results.
''' </summary>
Public Class ParallelResultRunner(Of TInput, TOutput)
    Inherits MultiConsumerTaskWithDBAndResult(Of TInput, TOutput)

    Public Sub New(h As ProcessItemDel)
        _handler = h
    End Sub

    Public Delegate Function ProcessItemDel(ddx As MelreDorContext, itg As TInput) As TOutput
    Private _handler As ProcessItemDel

    Public Overrides Function ProduceItem(ddx As MelreDorContext, itg As TInput) As TOutput

        Return _handler.Invoke(ddx, itg)

    End Function


End Class
