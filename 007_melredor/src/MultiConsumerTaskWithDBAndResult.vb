''' <summary>
''' Turns per-item processing into result production: ProduceItem returns a value for each input,
''' and any result that is not a null reference is added to the thread-safe ResultValues bag and
''' raised through NewResult.
''' </summary>
Public MustInherit Class MultiConsumerTaskWithDBAndResult(Of TInput, TOutput)
    Inherits MultiConsumerTaskWithDB(Of TInput)

    Public MustOverride Function ProduceItem(ddx As MelreDorContext, itg As TInput) As TOutput

    Public Event NewResult(result As TOutput)

    Public ResultValues As New Concurrent.ConcurrentBag(Of TOutput)

    Public Overrides Sub ProcessItem(ddx As MelreDorContext, itg As TInput)

        Dim rval As TOutput = Me.ProduceItem(ddx, itg)

        If (rval IsNot Nothing) Then

            ResultValues.Add(rval)

            RaiseEvent NewResult(rval)
        End If


    End Sub

End Class
