Namespace Customer
Public Class Dbconvtype
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbconvtype")
        With tbl
            .PrimaryKey("typeno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(50)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
