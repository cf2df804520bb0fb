Namespace Stock
Public Class St_Order_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_order_image")
        With tbl
            .PrimaryKey("orderimageno", ddTypes.aInteger)
            .Column("orderno", ddTypes.aInteger).ForeignKey("st_order", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
