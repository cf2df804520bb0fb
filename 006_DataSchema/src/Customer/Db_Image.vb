Namespace Customer
Public Class Db_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_image")
        With tbl
            .PrimaryKey("dbimageno", ddTypes.aInteger)
            .Column("custno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
