Namespace Customer
Public Class Dbcrqualification
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbcrqualification")
        With tbl
            .PrimaryKey("qualificationno", ddTypes.aInteger)
            .Column("points", ddTypes.aInteger)
            .Column("qualification", ddTypes.aString).Length(40)
        End With
        Return tbl
    End Function
End Class
End Namespace
