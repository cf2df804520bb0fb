Namespace Employee
Public Class Emp_Leave
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_leave")
        With tbl
            .PrimaryKey("leaveno", ddTypes.aInteger)
            .Column("branchno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            .Column("empno", ddTypes.aInteger).ForeignKey("employees")
            .Column("leaveearned", ddTypes.aDecimal).Precision(7, 2)
            .Column("leavefrom", ddTypes.aDate)
            .Column("leavetaken", ddTypes.aDecimal).Precision(7, 2)
            .Column("leaveto", ddTypes.aDate)
            .Column("nota", ddTypes.aString).Length(250)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger).ForeignKey("employees")
            .Column("days", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
