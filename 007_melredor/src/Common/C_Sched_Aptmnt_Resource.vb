' Lets an appointment's resource detail list attach each resource row to its parent appointment.
Namespace Common
Partial Public Class C_Sched_Aptmnt_Resource
    Implements IDetailObject(Of C_Sched_Appointment)

    Public Sub setParent(ob As C_Sched_Appointment) Implements IDetailObject(Of C_Sched_Appointment).setParent
        Me.setAppointment(ob)
    End Sub
End Class
End Namespace
