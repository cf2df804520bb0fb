Namespace Customer
Public Class Dbrace
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbrace")
        With tbl
            .PrimaryKey("raceno", ddTypes.aInteger)
            .Column("racedescription", ddTypes.aString).Length(20)
        End With
        Return tbl
    End Function
End Class
End Namespace
