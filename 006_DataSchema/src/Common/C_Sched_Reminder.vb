Namespace Common
Public Class C_Sched_Reminder
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("c_sched_reminder")
        With tbl
            .PrimaryKey("reminderno", ddTypes.aInteger)
            .Column("appointmentno", ddTypes.aInteger).ForeignKey("c_sched_appointment")
            .Column("alert_time", ddTypes.aDateTime)
            .Column("customer_sms", ddTypes.aBoolean)
            .Column("customer_sms_target", ddTypes.aString).Length(255)
            .Column("customer_email", ddTypes.aBoolean)
            .Column("customer_email_target", ddTypes.aString).Length(255)
            .Column("employee_popup", ddTypes.aBoolean)
            .Column("employee_sms", ddTypes.aBoolean)
            .Column("employee_email", ddTypes.aBoolean)
            .Column("is_dismissed", ddTypes.aBoolean)
            .Column("is_reminder_email_sent", ddTypes.aBoolean)
            .Column("is_reminder_sms_sent", ddTypes.aBoolean)
        End With
        Return tbl
    End Function
End Class
End Namespace
