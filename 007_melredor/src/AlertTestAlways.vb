''' <summary>
''' Test alert that reports the same fixed message on every check and asks to be checked every
''' minute.
''' </summary>
Public Class AlertTestAlways
    Implements IAlert
    Public Function GetInterval(ddx As MelreDorContext) As System.TimeSpan Implements IAlert.GetInterval
        Return TimeSpan.FromMinutes(1)
    End Function

    Public Function HasAlert(ddx As MelreDorContext) As AlertResult Implements IAlert.HasAlert
        Return New AlertResult("Always A Crises")
    End Function
End Class
