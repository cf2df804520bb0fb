''' <summary>
''' Outcome of a business check: OK, or failed with the reason.
''' </summary>
Public Class ValidityCheckResult

    Public ReadOnly Property IsFailed As Boolean
    Public ReadOnly Property Reason As String

    Private Sub New(failed As Boolean, reason As String)
        Me.IsFailed = failed
        Me.Reason = reason
    End Sub

    Public Shared Function Fail(reason As String) As ValidityCheckResult
        Return New ValidityCheckResult(True, reason)
    End Function

    Public Shared Function OK() As ValidityCheckResult
        Return New ValidityCheckResult(False, Nothing)
    End Function

End Class
