''' <summary>
''' Outcome of a call that reports failure in the body instead of an HTTP error status.
''' </summary>
Public Class GenericResponse
    Public Property Success As Boolean
    Public Property Response As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A failure carrying the exception's message.
    ''' </summary>
    Public Sub New(ex As Exception)
        Success = False
        Response = ex.Message
    End Sub
End Class
