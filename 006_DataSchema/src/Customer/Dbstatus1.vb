Namespace Customer
Public Class Dbstatus1
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbstatus1")
        With tbl
            .PrimaryKey("statusno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
