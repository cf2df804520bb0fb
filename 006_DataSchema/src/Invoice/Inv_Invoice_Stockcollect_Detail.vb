Namespace Invoice
Public Class Inv_Invoice_Stockcollect_Detail
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("inv_invoice_stockcollect_detail")
        With tbl
            .PrimaryKey("collectiondetailno", ddTypes.aInteger)
            .Column("collectionno", ddTypes.aInteger).ForeignKey("inv_invoice_stockcollect", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("inv_invoice_detailno", ddTypes.aInteger).ForeignKey("inv_invoice_detail")
            .Column("quantity_collected", ddTypes.aDecimal).Precision(18, 6)
        End With
        Return tbl
    End Function
End Class
End Namespace
