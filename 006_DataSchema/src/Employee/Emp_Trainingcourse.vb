Namespace Employee
Public Class Emp_Trainingcourse
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_trainingcourse")
        With tbl
            .PrimaryKey("courseno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("coursecode", ddTypes.aString).Length(60)
            .Column("description", ddTypes.aString).Length(250)
            .Column("editdate", ddTypes.aDateTime)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
