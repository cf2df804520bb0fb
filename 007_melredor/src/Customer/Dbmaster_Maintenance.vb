' Refreshes each customer's DATELASTBUY to the latest dbdetail date, falling back to the latest
' invoice date; a customer with neither gets NULL from coalesce.
Imports MelreDor.Tasks

Namespace Customer
Public Class Dbmaster_Maintenance
    Inherits MaintenanceBase

    Public Overrides ReadOnly Property TaskName() As String
        Get
            Return "Customer Maintenance"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        ReportProgress(0, "Customer: Updating Lastbuy...")
        ddx.BeginSave(False, False, Nothing, Nothing)
        ddx.runSQL("update DBMASTER SET DATELASTBUY = coalesce((select max(DBDATE) from dbdetail where dbdetail.custno=dbmaster.custno),(select max(INVOICEDATE) from inv_invoice where inv_invoice.custno=dbmaster.custno))")
        ddx.EndSave(False)
    End Sub

End Class
End Namespace
