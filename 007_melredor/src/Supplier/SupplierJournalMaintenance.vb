' Sets the VAT sign on SJ ledger rows without VATREKONNO: rows with a credit get positive VAT,
' rows with a debit negative VAT.
Namespace Supplier
Public Class SupplierJournalMaintenance
    Inherits MaintenanceBase

    Public Overrides Sub Run(ddx As MelreDorContext)
        ddx.runSQL("UPDATE GLDETAIL SET VATAMOUNT = VATAMOUNT * -1 where MODULE = 'SJ' and credit > 0 and VATAMOUNT < 0 and VATREKONNO is null")
        ddx.runSQL("UPDATE GLDETAIL SET VATAMOUNT = VATAMOUNT * -1 where MODULE = 'SJ' and debit > 0 and VATAMOUNT > 0  and VATREKONNO is null")
    End Sub
End Class
End Namespace
