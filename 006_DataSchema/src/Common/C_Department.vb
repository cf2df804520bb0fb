Namespace Common
Public Class C_Department
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_department")
        With tbl
            .PrimaryKey("departmentno", ddTypes.aInteger)
            .Column("department", ddTypes.aString).Length(100)
        End With
        Return tbl
    End Function
End Class
End Namespace
