''' <summary>
''' Raises an alert when purchase orders that are not ordered, not cancelled and not approved have a
''' TOTAL_INC above a configured threshold. The check interval, in minutes, comes from
''' configuration.
''' </summary>
Public Class PurchaseOrderApprovalsNeededAlert
    Implements IAlert
    Public Function GetInterval(ddx As MelreDorContext) As System.TimeSpan Implements IAlert.GetInterval
        Return TimeSpan.FromMinutes(ddx.Config.getConfigInt("stock.purchaseorder.approval.alert_approvals_needed.interval"))
    End Function

    Public Function HasAlert(ddx As MelreDorContext) As AlertResult Implements IAlert.HasAlert
        ' The check is on by default and stops only when the setting is explicitly false.
        If Not ddx.Config.getConfigBool("stock.purchaseorder.approval.alert_approvals_needed", True) Then Return AlertResult.No
        Dim approvalsneeded = ddx.getSQLvalueLong("select count(*) from ST_ORDER where is_ordered = 0 AND is_cancelled = 0 AND IS_APPROVED = 0 AND TOTAL_INC > @threshold",
                                                  New With {.threshold = ddx.Config.getConfigDecimal("stock.puchaseorder.approval.threshold")})
        ' With 3 matching orders the translated message reads '3 Purchase Order(s) need approval';
        ' a zero count returns AlertResult.No.
        If approvalsneeded > 0 Then Return New AlertResult(String.Format(TR("{0} Purchase Order(s) need approval", "stock.purchaseorder.approval.alert_approvals_needed.alert.message"), approvalsneeded))
        Return AlertResult.No
    End Function
End Class
