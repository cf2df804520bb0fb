' Sends SMS reminders for appointments whose reminder is due, one database at a time. RunDb loads
' the due reminders and checks the SMS sender once. It then builds one message per reminder and
' texts each assigned employee who has a mobile number, and the customer target where set. Finally
' it marks the reminder sent and saves it. EnabledDB runs the same due-reminder query, so the task
' only reports enabled when there is work. NextRunDB places the next run 30 minutes after the last
' recorded run.
Imports BackendServiceClient
Imports melredor
Imports melredor.Common

Public Class AppointmentReminderSMSTask
    Inherits ScheduledDatabaseTask

    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Private Function GetDueReminders(ddx As MelreDorContext) As MelreDorBindingList(Of C_Sched_Reminder)
        Return C_Sched_Reminder.forTimeSMS(ddx, Now)
    End Function

    Protected Overrides Sub RunDb(ddx As MelreDorContext)
        Dim reminders As MelreDorBindingList(Of C_Sched_Reminder) = GetDueReminders(ddx)
        ' With nothing due, return before creating a sender.
        If reminders.Count = 0 Then Return

        Dim sender As Integrations.SMSSender = Integrations.SMSSender.Create(ddx)
        Try
            sender.VerifySettings(ddx)
            sender.Check()
        Catch ex As Exception
            Return
        End Try

        For Each r In reminders
            Try
                Dim appt = r.Appointment
                Dim fields As New List(Of String) From {
                    String.Format("Reminder"),
                    String.Format("{0}", ddx.DefaultBranch.tradingname),
                    String.Format("About:{0}", appt.subject),
                    String.Format("Start:{0}", appt.starttime),
                    String.Format("Where:{0}", appt.location)
                }
                Dim xmsg = Join(fields.ToArray, vbNewLine)

                ' One try wraps the whole loop, so a failed send stops the remaining employees,
                ' but the error is swallowed and the reminder is still marked sent below.
                If r.employee_sms Then
                    Try
                        For Each resource In appt.Resources
                            Dim emp = resource.Resource
                            If emp.employeeno.HasValue AndAlso Not String.IsNullOrEmpty(emp.Employee.mobile) Then
                                sender.SendSMS(xmsg, emp.Employee.mobile)
                            End If
                        Next
                    Catch ex As Exception
                        'ignore error, try anyway
                    End Try
                End If

                If r.customer_sms Then
                    Try
                        If Not String.IsNullOrEmpty(r.customer_sms_target) Then
                            sender.SendSMS(xmsg, r.customer_sms_target)
                        End If
                    Catch ex As Exception
                        'ignore error, try anyway
                    End Try
                End If

                ' Set even when some sends failed; only an exception while building the message or
                ' saving leaves the reminder unmarked, and that is written to stderr.
                r.is_reminder_sms_sent = True
                ddx.Save(r)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString)
            End Try
        Next
    End Sub

    Public Overrides Function EnabledDB(ddx As MelreDorContext) As Boolean
        Dim reminders As MelreDorBindingList(Of C_Sched_Reminder) = GetDueReminders(ddx)
        If reminders.Count > 0 Then Return True
        Return False
    End Function

    Public Overrides Function NextRunDB(ddx As MelreDorContext) As Date
        Return LastRun.AddMinutes(30)
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function


End Class
