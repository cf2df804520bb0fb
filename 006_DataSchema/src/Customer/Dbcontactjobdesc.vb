Namespace Customer
Public Class Dbcontactjobdesc
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbcontactjobdesc")
        With tbl
            .PrimaryKey("typeno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(35)
        End With
        Return tbl
    End Function
End Class
End Namespace
