Namespace Common
Public Class C_Importantnumbers_Images
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_importantnumbers_images")
        With tbl
            .PrimaryKey("importantnumberimageno", ddTypes.aInteger)
            .Column("importantnumberno", ddTypes.aInteger).ForeignKey("c_importantnumbers", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
