Namespace Common
Public Class C_Config_List
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_config_list")
        With tbl
            .PrimaryKey("id", ddTypes.aString).Length(255)
            .Column("tag", ddTypes.aString).Length(255)
            .Column("name", ddTypes.aString).Length(255)
            .Column("payload", ddTypes.aText)
        End With
        Return tbl
    End Function
End Class
End Namespace
