Namespace Customer
Public Class Dbcontacttype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbcontacttype")
        With tbl
            .PrimaryKey("id", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(30)
        End With
        Return tbl
    End Function
End Class
End Namespace
