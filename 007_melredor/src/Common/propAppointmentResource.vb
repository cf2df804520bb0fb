' An appointment's list of resource links. GetIds reloads the list and returns each resource
' number. AddEmployee does nothing if a linked resource already has that employee, otherwise it
' links the first resource with that employeeno. If no such resource exists, it creates and saves
' one, then links it.
Namespace Common
Public Class propAppointmentResource
    Inherits MelreDorDetailBindingList(Of C_Sched_Appointment, C_Sched_Aptmnt_Resource)


    Public Sub New(ByVal ob As C_Sched_Appointment)
        MyBase.New("appointmentno", ob)
    End Sub
    Public Function GetIds() As List(Of String)
        Load(_master._ddx)
        Dim out As New List(Of String)
        For Each r In Me
            out.Add(r.resourceno)
        Next
        Return out
    End Function
    Public Sub AddEmployee(ByVal empno As Integer)

        'If already present, ignore.
        For Each kv In Me
            If kv.Resource.employeeno = empno Then Return
        Next
        For Each r In _master._ddx.All(Of C_Sched_Resource)()
            If r.employeeno = empno Then
                Dim rel As New C_Sched_Aptmnt_Resource()
                rel.setResource(r)
                rel.setAppointment(_master)
                Me.Add(rel)
                Return
            End If
        Next
        ' The new resource is saved at once, but the link is only added to the list.
        Dim new_res As New C_Sched_Resource()
        new_res._ddx = _master._ddx
        new_res.employeeno = empno
        _master._ddx.Save(new_res)
        Dim new_rel As New C_Sched_Aptmnt_Resource()
        new_rel.setResource(new_res)
        new_rel.setAppointment(_master)
        Add(new_rel)

    End Sub

End Class

End Namespace
