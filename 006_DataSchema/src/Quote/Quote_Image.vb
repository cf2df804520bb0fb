Namespace Quote
Public Class Quote_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("quote_image")
        With tbl
            .PrimaryKey("quoteimageno", ddTypes.aInteger)
            .Column("quoteno", ddTypes.aInteger).ForeignKey("quote", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
