''' <summary>
''' Holds an alert check's outcome: the message constructor sets Alert to True, while No and the
''' empty constructor leave it False.
''' </summary>
Public Class AlertResult
    Public Property Alert As Boolean = False
    Public Property Message As String
    Public Shared Function No() As AlertResult
        Dim o As New AlertResult
        o.Alert = False
        Return o
    End Function
    Public Sub New()

    End Sub
    Public Sub New(m As String)
        Alert = True
        Message = m
    End Sub
End Class
