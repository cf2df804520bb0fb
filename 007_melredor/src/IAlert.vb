' Interface for defining alert objects.
Public Interface IAlert
    Function HasAlert(ddx As MelreDorContext) As AlertResult
    ''' <summary>
    ''' Each alert reports its own interval, worked out with the context.
    ''' </summary>
    Function GetInterval(ddx As MelreDorContext) As System.TimeSpan
End Interface
