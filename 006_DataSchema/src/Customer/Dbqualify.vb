' Describes dbqualify, keyed by integer qualifyno, with a 200-length description and two plain
' integer columns, getal and points.
Namespace Customer
Public Class Dbqualify
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbqualify")
        With tbl
            .PrimaryKey("qualifyno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(200)
            .Column("getal", ddTypes.aInteger)
            .Column("points", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
