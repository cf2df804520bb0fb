Namespace Customer
Public Class Dbleadsource
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbleadsource")
        With tbl
            .PrimaryKey("leadsourceno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
