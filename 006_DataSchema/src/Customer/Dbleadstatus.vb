Namespace Customer
Public Class Dbleadstatus
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("dbleadstatus")
        With tbl
            .PrimaryKey("leadstatusno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(150)
        End With
        Return tbl
    End Function
End Class
End Namespace
