Namespace Employee
Public Class Emp_Leave_Unpaid
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_leave_unpaid")
        With tbl
            .PrimaryKey("unpaidleaveno", ddTypes.aInteger)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("leavefrom", ddTypes.aDate)
            .Column("leaveto", ddTypes.aDate)
            .Column("leavetaken", ddTypes.aDecimal).Precision(7, 2)
            .Column("nota", ddTypes.aString).Length(250)
            .Column("edit_date", ddTypes.aDateTime)
            .Column("edit_user", ddTypes.aInteger).ForeignKey("employees")
        End With
        Return tbl
    End Function
End Class
End Namespace
