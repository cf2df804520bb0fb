Namespace Customer
Public Class Dbcrage
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbcrage")
        With tbl
            .PrimaryKey("dbcrageno", ddTypes.aInteger)
            .Column("age", ddTypes.aString).Length(10)
            .Column("points", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
