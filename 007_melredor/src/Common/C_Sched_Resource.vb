' When employeeno is set on a resource bound to a context, its name is copied from the employee's
' display name; clearing employeeno leaves the name unchanged.
Namespace Common
Public Class C_Sched_Resource
    Inherits Global.melredor.DD.Common.C_Sched_Resource

    Private Sub C_Sched_Resource_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles MyBase.PropertyChanged
        If _ddx Is Nothing Then Return

        Select Case e.PropertyName

            Case "employeeno"
                If employeeno.HasValue Then
                    Me.name = Employee.DisplayName
                End If

        End Select

    End Sub

End Class


End Namespace
