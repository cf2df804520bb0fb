Namespace Stock
Public Class Stock_Take_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_take_image")
        With tbl
            .PrimaryKey("stakeimageno", ddTypes.aInteger)
            .Column("takeno", ddTypes.aInteger).ForeignKey("stock_take", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
