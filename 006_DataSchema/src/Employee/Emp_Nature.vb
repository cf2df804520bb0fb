Namespace Employee
Public Class Emp_Nature
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_nature")
        With tbl
            .PrimaryKey("natureno", ddTypes.aInteger)
            .Column("nature", ddTypes.aString).Length(150)
            .Column("nota", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
