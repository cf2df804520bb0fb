Namespace App
Public Class Core_Brisavex_Publish
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_brisavex_publish")
        With tbl
            .PrimaryKey("pubno", ddTypes.aInteger)
            .Column("entityno", ddTypes.aInteger).ForeignKey("core_brisavex_entitytype")
            .Column("local_id", ddTypes.aInteger)
            .Column("sent_datetime", ddTypes.aDateTime)
        End With
        Return tbl
    End Function
End Class
End Namespace
