Namespace Common
Public Class C_Document_Image
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_document_image")
        With tbl
            .PrimaryKey("docimgno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(50)
            .Column("description", ddTypes.aString).Length(255)
            .Column("bits", ddTypes.aByte)
            .Column("is_image", ddTypes.aBoolean)
            .Column("type", ddTypes.aString).Length(4)
            .Column("tag", ddTypes.aString).Length(255)
            .Column("web_remotehash", ddTypes.aString).Length(255)
            .Column("orderer", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
