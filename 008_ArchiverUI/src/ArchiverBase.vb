''' <summary>
''' Base for archive steps: DoCancel checks Master for a cancel request, and Prg formats progress
''' messages for Master.
''' </summary>
Public Class ArchiverBase
    Public Property Master As ArchiveData
    Sub New()
    End Sub

    Protected Function DoCancel() As Boolean
        If Master.CancellationRequested Then
            Prg("Cancelled")
            Return True
        End If
    End Function

    Sub Prg(ByVal format As String, ByVal ParamArray args() As Object)
        Master.Prg(String.Format(format, args))
    End Sub
End Class
