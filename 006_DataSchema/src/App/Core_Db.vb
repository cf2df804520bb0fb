Namespace App
Public Class Core_Db
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("core_db")
        With tbl
            .PrimaryKey("coredbno", ddTypes.aInteger)
            .Column("version_i", ddTypes.aInteger)
            .Column("version_ts", ddTypes.aDateTime)
            .Column("version_mayor", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
