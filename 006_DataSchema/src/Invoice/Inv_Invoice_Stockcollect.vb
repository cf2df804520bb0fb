Namespace Invoice
Public Class Inv_Invoice_Stockcollect
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_invoice_stockcollect")
        With tbl
            .PrimaryKey("collectionno", ddTypes.aInteger)
            .Column("datum", ddTypes.aDateTime)
            .Column("invoiceno", ddTypes.aInteger).ForeignKey("inv_invoice", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("signature_image", ddTypes.aByte)
            .Column("signature_data", ddTypes.aText)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
