Namespace Supplier
Public Class Cr_Recon_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("cr_recon_image")
        With tbl
            .PrimaryKey("crreconimageno", ddTypes.aInteger)
            .Column("cr_reconno", ddTypes.aInteger).ForeignKey("cr_recon", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
