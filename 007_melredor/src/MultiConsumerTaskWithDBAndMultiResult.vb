''' <summary>
''' MultiConsumerTaskWithDBAndResult for producers that give any number of results per input:
''' every item ProduceItem yields is stored and raised.
''' </summary>
Public MustInherit Class MultiConsumerTaskWithDBAndMultiResult(Of TInput, TOutput)
    Inherits MultiConsumerTaskWithDB(Of TInput)

    Public MustOverride Function ProduceItem(ddx As MelreDorContext, itg As TInput) As IEnumerable(Of TOutput)

    Public Event NewResult(result As TOutput)

    Public ResultValues As New Concurrent.ConcurrentBag(Of TOutput)

    Public Overrides Sub ProcessItem(ddx As MelreDorContext, itg As TInput)

        For Each rval As TOutput In Me.ProduceItem(ddx, itg)

            ResultValues.Add(rval)

            RaiseEvent NewResult(rval)

        Next

    End Sub

End Class
