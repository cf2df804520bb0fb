Namespace Quote
Public Class Qu_Sales_Order_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("qu_sales_order_image")
        With tbl
            .PrimaryKey("salesorderimageno", ddTypes.aInteger)
            .Column("salesorderno", ddTypes.aInteger).ForeignKey("qu_sales_order", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
