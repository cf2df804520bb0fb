Namespace Common
Public Class C_Sched_Resource
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_sched_resource")
        With tbl
            .PrimaryKey("resourceno", ddTypes.aInteger)
            .Column("name", ddTypes.aString).Length(255)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
