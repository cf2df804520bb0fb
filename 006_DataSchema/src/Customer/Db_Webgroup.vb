Namespace Customer
Public Class Db_Webgroup
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("db_webgroup")
        With tbl
            .PrimaryKey("webgroupno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
