Namespace Common
Public Class C_Document_Image_Unassociated
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_document_image_unassociated")
        With tbl
            .PrimaryKey("unassociatedimg", ddTypes.aInteger)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
