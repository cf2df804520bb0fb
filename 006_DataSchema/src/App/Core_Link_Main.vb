Namespace App
Public Class Core_Link_Main
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_link_main")
        With tbl
            .PrimaryKey("linkmainno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("tag", ddTypes.aString).Length(255)
            .Column("settings_json", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
