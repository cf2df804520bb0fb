Namespace Customer
Public Class Dbleadrating
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbleadrating")
        With tbl
            .PrimaryKey("leadratingno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
