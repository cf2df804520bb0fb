' Extends the reminder data object with queries for due, undismissed reminders: those shown to one
' employee, and those still waiting for an email or SMS send. It also converts between the stored
' alert time and an offset before the appointment start. propC_Sched_Reminder is an appointment's
' reminder list, keyed by appointmentno; GetFirstOrNew lets callers treat it as a single reminder.
Namespace Common
Public Class C_Sched_Reminder
    Inherits Global.melredor.DD.Common.C_Sched_Reminder
    Implements IDetailObject(Of C_Sched_Appointment)




    ''' <summary>
    ''' Lets the detail list attach this reminder to its appointment.
    ''' </summary>
    Public Sub setParent(ob As C_Sched_Appointment) Implements IDetailObject(Of C_Sched_Appointment).setParent
        Me.setAppointment(ob)
    End Sub


    ''' <summary>
    ''' Matches reminders due at or before dt that are not dismissed and whose appointment has a
    ''' resource belonging to this employee.
    ''' </summary>
    Public Shared Function forTimeAndEmp(ddx As MelreDorContext, dt As Date, EmpNo As Integer) As MelreDorBindingList(Of C_Sched_Reminder)

        Dim q As New MelreDorQuery(Of C_Sched_Reminder)(ddx)
        q.AddWhere("alert_time", "<=", dt)
        q.AddWhere("is_dismissed", False)
        Dim chans As String


        chans = <sql>
select appointmentno from C_SCHED_APTMNT_RESOURCE
left join C_SCHED_RESOURCE on (C_SCHED_APTMNT_RESOURCE.RESOURCENO = C_SCHED_RESOURCE.RESOURCENO)
WHERE employeeno={0}
                           </sql>.Value
        ' The employee number is formatted straight into the subquery text, which becomes an IN
        ' (...) custom condition.
        chans = String.Format(chans, EmpNo)
        q.AddCustomWhere(String.Format("appointmentno IN ({0})", chans))

        q.Run()

        Return q.List


    End Function


    Public Shared Function forTimeEmail(ddx As MelreDorContext, dt As Date) As MelreDorBindingList(Of C_Sched_Reminder)
        Dim ddq As New MelreDorQuery(Of C_Sched_Reminder)(ddx)
        ddq.AddWhere("alert_time", "<=", dt)
        ddq.AddWhere("is_dismissed", False)
        ' A sent flag of False or Nothing both count as not yet sent.
        ddq.AddWhere("is_reminder_email_sent", False).OrValue(Nothing)
        ' Either recipient flag is enough to include the reminder.
        ddq.AddCustomWhere("customer_email = 1 OR employee_email = 1")
        ddq.Run()
        Return ddq.List
    End Function

    Public Shared Function forTimeSMS(ddx As MelreDorContext, dt As Date) As MelreDorBindingList(Of C_Sched_Reminder)
        Dim ddq As New MelreDorQuery(Of C_Sched_Reminder)(ddx)
        ddq.AddWhere("alert_time", "<=", dt)
        ddq.AddWhere("is_dismissed", False)
        ddq.AddWhere("is_reminder_sms_sent", False).OrValue(Nothing)
        ddq.AddCustomWhere("customer_sms = 1 OR employee_sms = 1")
        ddq.Run()
        Return ddq.List
    End Function


    ''' <summary>
    ''' Use to set the RemindTime as a difference between the Appointment.Starttime.
    ''' </summary>
    ''' <value>The reminder time before start.</value>
    ''' <returns>The difference between the Appointment.Starttime and this Reminder's AlertTime</returns>
    ''' <remarks></remarks>
    Public Property ReminderTimeBeforeStart As TimeSpan
        Get
            ' Start minus alert time, using now when no alert time is set. Start 10:00 with alert
            ' 9:45 gives 15 minutes; an alert at 10:05 gives a negative span, which is clamped to
            ' 1 second.
            Dim ts As TimeSpan = Appointment.starttime - AppCore.Utils.coalesce(alert_time, Now)
            'can't be in the past... 
            If ts.Ticks < 0 Then
                ts = New TimeSpan(0, 0, 1)
            End If
            Return ts
        End Get
        Set(value As TimeSpan)
            ' A 15-minute value with a 10:00 start stores an alert time of 9:45.
            Me.alert_time = Appointment.starttime - value
            PropertyHasChanged("ReminderTimeBeforeStart")
        End Set
    End Property
End Class

Public Class propC_Sched_Reminder
    Inherits MelreDorDetailBindingList(Of C_Sched_Appointment, C_Sched_Reminder)


    Public Sub New(ByVal ob As C_Sched_Appointment)
        MyBase.New("appointmentno", ob)
    End Sub
    Public Function GetFirst() As C_Sched_Reminder

        ' Loads lazily on first use, passing no context.
        If Not IsLoaded Then Me.Load(Nothing)
        If Count > 0 Then Return Me(0)
        Return Nothing

    End Function
    Public Function GetFirstOrNew() As C_Sched_Reminder

        If Not IsLoaded Then Me.Load(Nothing)
        If Count > 0 Then Return Me(0)
        ' The new reminder takes the master's context and appointment link before it joins the
        ' list; it is not saved here.
        Dim ob As New C_Sched_Reminder()
        ob._ddx = Me._master._ddx
        ob.setAppointment(Me._master)
        Add(ob)
        Return ob

    End Function
End Class


End Namespace
