''' <summary>
''' Alert that counts sales orders that are neither complete nor cancelled and whose order date is
''' more than a configured number of days in the past, checked every 60 minutes.
''' </summary>
Public Class SalesOrder_Alert
    Implements IAlert

    Private Function OldSalesOrdersCount(ddx As MelreDorContext, age As Integer) As Integer
        ' The age test is strict: with age 30, an order exactly 30 days old is not counted, but
        ' one 31 days old is.
        Dim qrytext As String = <sql>
SELECT
count(*)
FROM
  qu_sales_order
WHERE
  IS_COMPLETE = 0 AND IS_CANCELLED = 0 AND (current_date - orderdate) > @age
                      </sql>.Value

        Dim count As Integer = CInt(ddx.getSQLvalueInt(qrytext, New With {age}))

        Return count
    End Function

    Public Function HasAlert(ddx As MelreDorContext) As AlertResult Implements IAlert.HasAlert

        Dim AgeX As Integer = ddx.Config.getConfigInt("salesorder.alert.olderthanx")
        ' A setting of 0 turns the alert off without running the query.
        If AgeX = 0 Then
            Return AlertResult.No
        End If

        Dim oldQ As Integer = OldSalesOrdersCount(ddx, AgeX)
        If oldQ > 0 Then
            Dim txt As String = String.Format(Main.TR("{0} Sales Orders older than {1} days", "salesorder.alert.oldquotes"), oldQ, AgeX)
            Return New AlertResult(txt)
        End If

        Return AlertResult.No()
    End Function

    Public Function GetInterval(ddx As MelreDorContext) As TimeSpan Implements IAlert.GetInterval
        Return TimeSpan.FromMinutes(60)
    End Function
End Class
