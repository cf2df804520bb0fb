Namespace Customer
Public Class Dbconvabout
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbconvabout")
        With tbl
            .PrimaryKey("aboutno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(50)
        End With
        Return tbl
    End Function
End Class
End Namespace
