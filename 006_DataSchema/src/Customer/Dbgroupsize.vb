Namespace Customer
Public Class Dbgroupsize
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbgroupsize")
        With tbl
            .PrimaryKey("groupsizeno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
