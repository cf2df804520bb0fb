''' <summary>
''' Alerts the active user with the count of conversation follow-ups FollowupCount reports for
''' today's date, unless the customer.alert.followup setting, true by default, is off; a zero count
''' gives no alert, and the check repeats every sixty minutes.
''' </summary>
Public Class customer_alert
    Implements IAlert

    Public Function HasAlert(ddx As MelreDorContext) As AlertResult Implements IAlert.HasAlert
        If Not ddx.Config.getConfigBool("customer.alert.followup", True) Then
            Return AlertResult.No
        End If
        Dim cnt As Integer = melredor.Employee.Employees.FollowupCount(ddx, ddx.ActiveUser.empno, Nothing, Date.Today)
        If cnt > 0 Then
            Return New AlertResult(String.Format(Main.TR("{0} Conversation follow ups", "customer.alert.followup"), cnt))
        End If
        Return AlertResult.No
    End Function

    Public Function GetInterval(ddx As MelreDorContext) As TimeSpan Implements IAlert.GetInterval
        Return TimeSpan.FromMinutes(60)
    End Function
End Class
