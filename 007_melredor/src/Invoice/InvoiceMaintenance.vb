' Maintenance pass that sets the invoice default exchange rate to 1 wherever it is stored as 0. Go
' runs it once.
Namespace Invoice
Public Class InvoiceMaintenance
    Inherits MaintenanceBase
    Public Overrides Sub Run(ByVal ddx As MelreDorContext)
        ddx.runSQL("update inv_invoice set CURRENCY_ROE_DEFAULT = 1 where CURRENCY_ROE_DEFAULT = 0")
    End Sub
    Public Shared Sub Go(ByVal ddx As MelreDorContext)
        Dim im As New InvoiceMaintenance : im.Run(ddx)
    End Sub
End Class
End Namespace
