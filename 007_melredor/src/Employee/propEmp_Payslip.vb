' Binding list of payslips under a payment run, linked by paymentrunno. New payslips share the
' run's context, and every added, removed or changed payslip calls the run's __Changed so the
' master registers the edit.
Imports System.ComponentModel

Namespace Employee
    Public Class propEmp_Payslip
        Inherits MelreDorDetailBindingList(Of Emp_Payment_Run, Emp_Payslip)

        Public Sub New(ps As Emp_Payment_Run)
            MyBase.New("paymentrunno", ps, Nothing)
        End Sub

        Private Sub _AddingNew(sender As Object, e As AddingNewEventArgs) Handles Me.AddingNew
            Dim s = New Emp_Payslip()
            s._ddx = _master._ddx
            e.NewObject = s
        End Sub

        Private Sub propEmp_Payslip_ItemAddedOrRemoved() Handles Me.ItemAddedOrRemoved
            _master.__Changed()
        End Sub

        Private Sub propEmp_Payslip_ItemChanged() Handles Me.ItemChanged
            _master.__Changed()
        End Sub
    End Class
End Namespace
