Namespace Stock
Public Class St_Goods_Receiving_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_goods_receiving_image")
        With tbl
            .PrimaryKey("grvimageno", ddTypes.aInteger)
            .Column("grvno", ddTypes.aInteger).ForeignKey("st_goods_receiving", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
