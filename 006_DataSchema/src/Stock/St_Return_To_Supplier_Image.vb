Namespace Stock
Public Class St_Return_To_Supplier_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("st_return_to_supplier_image")
        With tbl
            .PrimaryKey("rtsimageno", ddTypes.aInteger)
            .Column("rtsno", ddTypes.aInteger).ForeignKey("st_return_to_supplier", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
