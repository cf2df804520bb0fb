Namespace Employee
Public Class Emp_Pensionfund
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_pensionfund")
        With tbl
            .PrimaryKey("pensionfundno", ddTypes.aInteger)
            .Column("contacts", ddTypes.aString).Length(255)
            .Column("employee_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("employer_perc", ddTypes.aDecimal).Precision(12, 2)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("pensionfund", ddTypes.aString).Length(150)
            .Column("telnumbers", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
