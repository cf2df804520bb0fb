Namespace App
Public Class Core_Link_Entitytype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_link_entitytype")
        With tbl
            .PrimaryKey("entitytypeno", ddTypes.aInteger)
            .Column("linkmainno", ddTypes.aInteger).ForeignKey("core_link_main")
            .Column("name", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
