Namespace Invoice
Public Class Inv_Invoice_Detail_Serial
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_invoice_detail_serial")
        With tbl
            .PrimaryKey("invoicedetailserialno", ddTypes.aInteger)
            .Column("inv_invoice_detailno", ddTypes.aInteger).ForeignKey("inv_invoice_detail", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("serialno", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
