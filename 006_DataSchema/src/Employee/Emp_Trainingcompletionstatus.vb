Namespace Employee
Public Class Emp_Trainingcompletionstatus
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_trainingcompletionstatus")
        With tbl
            .PrimaryKey("statusno", ddTypes.aInteger)
            .Column("completionstatus", ddTypes.aString).Length(80)
            .Column("editdate", ddTypes.aDateTime)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("useredit", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
