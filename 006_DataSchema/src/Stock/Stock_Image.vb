Namespace Stock
Public Class Stock_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stock_image")
        With tbl
            .PrimaryKey("stockimageno", ddTypes.aInteger)
            .Column("stockno", ddTypes.aInteger).ForeignKey("stmaster")
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("ext_url", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
