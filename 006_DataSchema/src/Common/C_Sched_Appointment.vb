Namespace Common
Public Class C_Sched_Appointment
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_sched_appointment")
        With tbl
            .PrimaryKey("appointmentno", ddTypes.aInteger)
            .Column("starttime", ddTypes.aDateTime)
            .Column("endtime", ddTypes.aDateTime)
            .Column("subject", ddTypes.aString).Length(255)
            .Column("status", ddTypes.aInteger)
            .Column("description", ddTypes.aString).Length(255)
            .Column("label", ddTypes.aInteger)
            .Column("location", ddTypes.aString).Length(255)
            .Column("allday", ddTypes.aBoolean)
            .Column("eventtype", ddTypes.aInteger)
            .Column("recurrenceinfo", ddTypes.aString).Length(255)
            .Column("reminderinfo", ddTypes.aString).Length(255)
            .Column("customerno", ddTypes.aInteger).ForeignKey("dbmaster")
            .Column("jobcardno", ddTypes.aInteger).ForeignKey("jobcard")
            .Column("salesorderno", ddTypes.aInteger).ForeignKey("qu_sales_order")
            .Column("outlook_id", ddTypes.aString).Length(255)
        End With
        Return tbl
    End Function
End Class
End Namespace
