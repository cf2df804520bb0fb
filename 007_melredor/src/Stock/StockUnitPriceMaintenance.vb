' Maintenance task that sets every zero or negative unit quantity in STOCK_UNIT_PRICE to 1 in one
' SQL update, reporting progress 0 and then 100.
Namespace Stock
Public Class StockUnitPriceMaintenance
    Inherits MaintenanceBase

    Public Overrides Sub Run(ByVal ddx As MelreDorContext)
        ReportProgress(0, "Setting Unit Quanity = 0 to 1")
        ddx.runSQL("UPDATE STOCK_UNIT_PRICE SET UNIT_QUANTITY = 1 WHERE UNIT_QUANTITY <= 0")
        ReportProgress(100, "Done")
    End Sub

End Class
End Namespace
