Namespace Jobcard_
Public Class Jobcard_Detail_Labour
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("jobcard_detail_labour")
        With tbl
            .PrimaryKey("joblabourno", ddTypes.aInteger)
            .Column("jobcardetailno", ddTypes.aInteger).ForeignKey("jobdetails")
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard", ForeignKey_Delete_Action.CASCADE, ForeignKey_Update_Action.Update)
            .Column("employeeno", ddTypes.aInteger).ForeignKey("employees")
            .Column("minutes_booked", ddTypes.aDecimal).Precision(12, 2)
            .Column("minutes_worked", ddTypes.aDecimal).Precision(12, 2)
            .Column("minutes_overtime", ddTypes.aDecimal).Precision(12, 2)
            .Column("hours_authorized", ddTypes.aDecimal).Precision(12, 2)
            .Column("nota", ddTypes.aString).Length(255)
            .Column("date_begin", ddTypes.aDate)
        End With
        Return tbl
    End Function
End Class
End Namespace
