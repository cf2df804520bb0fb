' Adds validation and parent linking to company contribution lines on a payslip, plus the binding
' list that holds them under the payslip by payslipno. A row added through the list arrives
' already tied to the master payslip and sharing its context. IsValid then checks the GL account,
' the payment GL account and the amount, in that order.
Imports System.ComponentModel

Namespace Employee
    Public Class Emp_Payslip_Companycontrib
        Inherits DD.Employee.Emp_Payslip_Companycontrib
        Implements IDetailObject(Of Emp_Payslip)

        Public Sub setParent(ob As Emp_Payslip) Implements IDetailObject(Of Emp_Payslip).setParent
            Me.setPayslip(ob)
        End Sub

        Public Function IsValid() As Boolean
            ' Earlier errors are cleared first and the checks stop at the first failure, so at
            ' most one column error is set per call.
            ClearErrors()
            If Not glaccno.HasValue Then
                SetColumnError("glaccno", "GL Account Required")
                Return False
            End If

            If Not payment_glaccno.HasValue Then
                SetColumnError("payment_glaccno", "GL Payment Account Required")
                Return False
            End If

            ' Only a negative amount fails; zero passes.
            If amount < 0 Then
                SetColumnError("amount", $"Amount must be > 0 - {description}")
                Return False
            End If
            Return True
        End Function
    End Class

    Public Class propEmp_Payslip_Companycontrib
        Inherits MelreDorDetailBindingList(Of Emp_Payslip, Emp_Payslip_Companycontrib)

        Public Sub New(ps As Emp_Payslip)
            MyBase.New("payslipno", ps, Nothing)
        End Sub

        Private Sub propEmp_Leave_AddingNew(sender As Object, e As AddingNewEventArgs) Handles Me.AddingNew
            Dim c = New Emp_Payslip_Companycontrib()
            c._ddx = _master._ddx
            c.setPayslip(_master)
            e.NewObject = c
        End Sub
    End Class
End Namespace
