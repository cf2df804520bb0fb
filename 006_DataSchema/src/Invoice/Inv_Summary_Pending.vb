Namespace Invoice
''' <summary>
''' Filled by triggers on the invoice and credit note tables with each touched document.
''' </summary>
Public Class Inv_Summary_Pending
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_summary_pending")
        With tbl
            .PrimaryKey("invsummarypending_no", ddTypes.aInteger)
            .Column("invoiceno", ddTypes.aInteger)
            .Column("creditnoteno", ddTypes.aInteger)
            .Trigger("CREATE OR ALTER TRIGGER INV_INVOICE_SUMPEND FOR INV_INVOICE ACTIVE AFTER INSERT OR UPDATE POSITION 10 AS BEGIN INSERT INTO INV_SUMMARY_PENDING (invoiceno) VALUES (NEW.invoiceno); END")
            .Trigger("CREATE OR ALTER TRIGGER INV_INVOICE_DETAIL_SUMPEND FOR INV_INVOICE_DETAIL ACTIVE AFTER INSERT OR UPDATE OR DELETE POSITION 10 AS BEGIN INSERT INTO INV_SUMMARY_PENDING (invoiceno) SELECT invoiceno FROM INV_INVOICE WHERE invoiceno = COALESCE(NEW.invoiceno, OLD.invoiceno); END")
            .Trigger("CREATE OR ALTER TRIGGER INV_CREDITNOTE_SUMPEND FOR INV_CREDITNOTE ACTIVE AFTER INSERT OR UPDATE POSITION 10 AS BEGIN INSERT INTO INV_SUMMARY_PENDING (creditnoteno) VALUES (NEW.creditnoteno); END")
            .Trigger("CREATE OR ALTER TRIGGER INV_CREDITNOTE_DETAIL_SUMPEND FOR INV_CREDITNOTE_DETAIL ACTIVE AFTER INSERT OR UPDATE OR DELETE POSITION 10 AS BEGIN INSERT INTO INV_SUMMARY_PENDING (creditnoteno) SELECT creditnoteno FROM INV_CREDITNOTE WHERE creditnoteno = COALESCE(NEW.creditnoteno, OLD.creditnoteno); END")
        End With
        Return tbl
    End Function
End Class
End Namespace
