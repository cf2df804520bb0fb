Namespace Stock
Public Class Stgroups_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("stgroups_image")
        With tbl
            .PrimaryKey("groupimageno", ddTypes.aInteger)
            .Column("groupno", ddTypes.aInteger).ForeignKey("stgroups", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
