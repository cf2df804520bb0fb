Namespace Employee
Public Class Emp_Equitygroup
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_equitygroup")
        With tbl
            .PrimaryKey("equitygroupno", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(80)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
