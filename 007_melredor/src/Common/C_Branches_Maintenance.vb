' Maintenance step that fills a missing branch number with the context's default branch number
' across ledger detail, document, journal, order and till tables. All the updates run inside one
' BeginSave/EndSave bracket, and progress is reported once before they start.
Namespace Common
Public Class C_Branches_Maintenance
    Inherits MaintenanceBase

    Public Overrides Sub Run(ddx As MelreDorContext)
        ddx.BeginSave()
        ReportProgress(0, "set empty branchno in transactions to default branchno")


        ' One parameter object is reused for every statement. Each UPDATE touches only rows whose
        ' branchno is null, so a second run changes nothing that is already set. For example, with
        ' default branch 3, a null gldetail branchno becomes 3, while a row already holding 5
        ' keeps 5.
        Dim defbranchno = New With {.branchno = ddx.DefaultBranchNo}
        ' The ledger detail tables come first. The order of the statements does not matter, since
        ' each one filters only its own table.
        ddx.runSQL("UPDATE gldetail SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE dbdetail SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE stdetail SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE crdetail SET branchno = @branchno WHERE branchno is null", defbranchno)

        ' Sales documents and job cards.
        ddx.runSQL("UPDATE inv_invoice SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE INV_CREDITNOTE SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE jobcard SET branchno = @branchno WHERE branchno is null", defbranchno)

        ' Stock adjustment, receiving and supplier-return documents.
        ddx.runSQL("UPDATE ST_ADJUSTMENT SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE ST_GOODS_RECEIVING SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE ST_RETURN_TO_SUPPLIER SET branchno = @branchno WHERE branchno is null", defbranchno)


        ' Payments and customer and supplier journals.
        ddx.runSQL("UPDATE DBPAYMENT SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE DB_JOURNAL SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE CR_JOURNAL SET branchno = @branchno WHERE branchno is null", defbranchno)

        ' EFT batches, cash-ups, quotes, sales orders and stock orders.
        ddx.runSQL("UPDATE GL_EFT_BATCH SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE INV_CASHUP_MAIN SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE QUOTE SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE QU_SALES_ORDER SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE ST_ORDER SET branchno = @branchno WHERE branchno is null", defbranchno)

        ' General ledger journals and till transactions close the list.
        ddx.runSQL("UPDATE GL_ADJUSTMENTJOURNAL SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE GL_CASH_JOURNAL SET branchno = @branchno WHERE branchno is null", defbranchno)
        ddx.runSQL("UPDATE Inv_Till_Transaction SET branchno = @branchno WHERE branchno is null", defbranchno)


        ddx.EndSave()
    End Sub
End Class
End Namespace
