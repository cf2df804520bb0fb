Imports BackendServiceClient
Imports melredor
Imports melredor.Common

''' <summary>
''' The e-mail sibling of AppointmentReminderSMSTask: one mail per due reminder to the appointment's
''' employees and/or its customer, then the reminder is marked as sent.
''' </summary>
Public Class AppointmentReminderEmailTask
    Inherits ScheduledDatabaseTask

    Public Sub New(db As ServerDatabase)
        MyBase.New(db)
    End Sub

    Private Function GetDueReminders(ddx As MelreDorContext) As MelreDorBindingList(Of C_Sched_Reminder)
        Return C_Sched_Reminder.forTimeEmail(ddx, Now)
    End Function

    Protected Overrides Sub RunDb(ddx As MelreDorContext)
        For Each r In GetDueReminders(ddx)
            Try
                Dim appt = r.Appointment
                Dim subject = String.Format("Reminder: {0}", appt.subject)
                Dim fields As New List(Of String) From {
                    String.Format("{0}", ddx.DefaultBranch.tradingname),
                    String.Format("About:{0}", appt.subject),
                    String.Format("Start:{0}", appt.starttime),
                    String.Format("Where:{0}", appt.location)
                }
                Dim xmsg = Join(fields.ToArray, vbNewLine)

                If r.employee_email Then
                    Try
                        For Each resource In appt.Resources
                            Dim emp = resource.Resource
                            If emp.employeeno.HasValue AndAlso AppCore.Utils.isValidEmail(emp.Employee.email) Then
                                GlobalMod.SendEmail(subject, xmsg, emp.Employee.email)
                            End If
                        Next
                    Catch ex As Exception
                        'ignore error, try anyway
                    End Try
                End If

                If r.customer_email Then
                    Try
                        If AppCore.Utils.isValidEmail(r.customer_email_target) Then
                            GlobalMod.SendEmail(subject, xmsg, r.customer_email_target)
                        End If
                    Catch ex As Exception
                        'ignore error, try anyway
                    End Try
                End If

                r.is_reminder_email_sent = True
                ddx.Save(r)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString)
            End Try
        Next
    End Sub

    Public Overrides Function EnabledDB(ddx As MelreDorContext) As Boolean
        Return GetDueReminders(ddx).Count > 0
    End Function

    Public Overrides Function NextRunDB(ddx As MelreDorContext) As Date
        Return LastRun.AddMinutes(30)
    End Function

    Public Overrides Function LastRun() As Date
        Return GetLastRun(Me)
    End Function
End Class
