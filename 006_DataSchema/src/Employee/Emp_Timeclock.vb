Namespace Employee
Public Class Emp_Timeclock
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_timeclock")
        With tbl
            .PrimaryKey("timeclockno", ddTypes.aInteger)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("clock_in", ddTypes.aDateTime)
            .Column("clock_out", ddTypes.aDateTime)
            .Column("hours_worked", ddTypes.aDecimal).Precision(5, 2)
            .Column("overtime_worked", ddTypes.aDecimal).Precision(5, 2)
            .Column("nighthours_worked", ddTypes.aDecimal).Precision(5, 2)
            .Column("is_publicholiday", ddTypes.aBoolean)
            .Column("is_complete", ddTypes.aBoolean)
            .Column("approved", ddTypes.aBoolean)
            .Column("approvedbyno", ddTypes.aInteger).ForeignKey("employees")
            .Column("note", ddTypes.aString).Length(200)
            .Column("payamount", ddTypes.aDecimal).Precision(12, 2)
        End With
        Return tbl
    End Function
End Class
End Namespace
