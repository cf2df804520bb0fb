' Adds validation and parent linking to fringe benefit lines on a payslip, plus the binding list
' that holds them by payslipno. New rows from the list are tied to the master payslip and share
' its context before they are returned. IsValid checks the tax code, GL account, payment GL
' account and amount in that order.
Imports System.ComponentModel

Namespace Employee
    Public Class Emp_Payslip_Fringebenefit
        Inherits DD.Employee.Emp_Payslip_Fringebenefit
        Implements IDetailObject(Of Emp_Payslip)

        Public Sub setParent(ob As Emp_Payslip) Implements IDetailObject(Of Emp_Payslip).setParent
            Me.setPayslip(ob)
        End Sub

        Public Function IsValid() As Boolean
            ' Errors are cleared first and the method returns at the first failure, so only one
            ' column error is ever set per call.
            ClearErrors()
            If Not taxcodeno.HasValue Then
                SetColumnError("taxcodeno", "Tax Code Required")
                Return False
            End If

            If Not glaccno.HasValue Then
                SetColumnError("glaccno", "GL Account Required")
                Return False
            End If

            If Not payment_glaccno.HasValue Then
                SetColumnError("payment_glaccno", "GL Payment Account Required")
                Return False
            End If

            ' Zero is accepted; only a negative amount fails.
            If amount < 0 Then
                SetColumnError("amount", $"Amount must be > 0 - {description}")
                Return False
            End If
            Return True
        End Function
    End Class

    Public Class propEmp_Payslip_Fringebenefit
        Inherits MelreDorDetailBindingList(Of Emp_Payslip, Emp_Payslip_Fringebenefit)

        Public Sub New(ps As Emp_Payslip)
            MyBase.New("payslipno", ps, Nothing)
        End Sub

        Private Sub propEmp_Leave_AddingNew(sender As Object, e As AddingNewEventArgs) Handles Me.AddingNew
            Dim c = New Emp_Payslip_Fringebenefit()
            c._ddx = _master._ddx
            c.setPayslip(_master)
            e.NewObject = c
        End Sub
    End Class
End Namespace
