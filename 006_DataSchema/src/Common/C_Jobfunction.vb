Namespace Common
Public Class C_Jobfunction
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_jobfunction")
        With tbl
            .PrimaryKey("jobfunctionno", ddTypes.aInteger)
            .Column("jobfunction", ddTypes.aString).Length(60)
        End With
        Return tbl
    End Function
End Class
End Namespace
