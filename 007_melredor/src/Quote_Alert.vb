' Alert that counts the active user's quotes older than a configured number of days, checked every
' 60 minutes.
Imports melredor.Employee

Public Class Quote_Alert
    Implements IAlert

    Public Function HasAlert(ddx As MelreDorContext) As AlertResult Implements IAlert.HasAlert
        Dim AgeX As Integer = ddx.Config.getConfigInt("quote.alert.olderthanx")
        ' A setting of 0, which is also what an unset key gives, turns the alert off.
        If AgeX = 0 Then
            Return AlertResult.No
        End If

        ' The count is limited to the active user's employee number.
        Dim oldQ As Integer = Employees.OldQuotesCount(ddx, ddx.ActiveUser.empno, AgeX)
        If oldQ > 0 Then
            Dim txt As String = String.Format(Main.TR("{0} Quotes older than {1} days", "quote.alert.oldquotes"), oldQ, AgeX)
            Return New AlertResult(txt)
        End If

        Return AlertResult.No()
    End Function

    Public Function GetInterval(ddx As MelreDorContext) As TimeSpan Implements IAlert.GetInterval
        Return TimeSpan.FromMinutes(60)
    End Function
End Class
