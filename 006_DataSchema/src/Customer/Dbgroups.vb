Namespace Customer
Public Class Dbgroups
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbgroups")
        With tbl
            .PrimaryKey("groupno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(100)
            .Column("parentno", ddTypes.aInteger).ForeignKey("dbgroups")
            .Column("sarscode", ddTypes.aString).Length(15)
            .Column("display_text", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
