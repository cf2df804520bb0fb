Namespace Customer
Public Class Dbroute
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbroute")
        With tbl
            .PrimaryKey("id", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
