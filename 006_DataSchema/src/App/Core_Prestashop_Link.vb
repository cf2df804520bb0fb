Namespace App
Public Class Core_Prestashop_Link
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_prestashop_link")
        With tbl
            .PrimaryKey("corepslinkno", ddTypes.aInteger)
            .Column("webshopurl", ddTypes.aString).Length(255)
            .Column("local_object", ddTypes.aString).Length(255)
            .Column("local_id", ddTypes.aString).Length(255)
            .Column("prestashop_object", ddTypes.aString).Length(255)
            .Column("prestashop_id", ddTypes.aString).Length(255)
            .Column("payload", ddTypes.aText)
            .Column("server_content", ddTypes.aText)
            .Column("siteno", ddTypes.aInteger).ForeignKey("core_prestashop_site")
        End With
        Return tbl
    End Function
End Class
End Namespace
