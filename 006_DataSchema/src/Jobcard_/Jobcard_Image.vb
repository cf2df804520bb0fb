Namespace Jobcard_
Public Class Jobcard_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("jobcard_image")
        With tbl
            .PrimaryKey("jobcardimageno", ddTypes.aInteger)
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
