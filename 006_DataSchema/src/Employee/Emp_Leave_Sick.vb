Namespace Employee
Public Class Emp_Leave_Sick
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_leave_sick")
        With tbl
            .PrimaryKey("sickno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("nota", ddTypes.aString).Length(255)
            .Column("serverno", ddTypes.aInteger)
            .Column("sickdays", ddTypes.aDecimal).Precision(8, 2)
            .Column("sickfrom", ddTypes.aDate)
            .Column("sickto", ddTypes.aDate)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
