Namespace Invoice
Public Class Inv_Invoice_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_invoice_image")
        With tbl
            .PrimaryKey("invoiceimageno", ddTypes.aInteger)
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
