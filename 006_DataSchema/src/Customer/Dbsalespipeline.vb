Namespace Customer
Public Class Dbsalespipeline
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbsalespipeline")
        With tbl
            .PrimaryKey("pipelineno", ddTypes.aInteger)
            .Column("ordering", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("parentno", ddTypes.aInteger).ForeignKey("dbsalespipeline")
            .Column("display_text", ddTypes.aString).Length(255)
            .Column("is_won", ddTypes.aBoolean)
            .Column("is_lost", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
