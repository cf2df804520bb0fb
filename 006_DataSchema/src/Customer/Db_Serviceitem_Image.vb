Namespace Customer
Public Class Db_Serviceitem_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_serviceitem_image")
        With tbl
            .PrimaryKey("serviceitemimageno", ddTypes.aInteger)
            .Column("serviceitemno", ddTypes.aInteger).ForeignKey("db_serviceitems")
            .Column("docimgno", ddTypes.aInteger).ForeignKey("c_document_image", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
        End With
        Return tbl
    End Function
End Class
End Namespace
