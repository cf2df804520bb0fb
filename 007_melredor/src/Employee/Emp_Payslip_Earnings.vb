' Adds validation, parent linking and tax-code-driven descriptions to earning lines on a payslip,
' with a binding list that keeps them under the payslip by payslipno. Rows added through the list
' come already linked to the master payslip and using its context. Setting taxcodeno loads that
' tax code and copies its description onto the line.
Imports System.ComponentModel
Imports AppCore

Namespace Employee
    Public Class Emp_Payslip_Earnings
        Inherits DD.Employee.Emp_Payslip_Earnings
        Implements IDetailObject(Of Emp_Payslip)

        Public Sub setParent(ob As Emp_Payslip) Implements IDetailObject(Of Emp_Payslip).setParent
            Me.setPayslip(ob)
        End Sub

        Public Function isValid() As Boolean
            ' Clears earlier errors, then reports only the first failed check, GL account first
            ' and amount second.
            Me.ClearErrors()
            If Not Me.glaccno.HasValue Then
                Me.SetColumnError("glaccno", $"GL Account Required - Earning {description}")
                Return False
            End If

            ' A zero amount is accepted; only negatives set the error.
            If amount < 0 Then
                Me.SetColumnError("amount", $"Amount must be > 0 - Earning {description}")
                Return False
            End If
            Return True
        End Function

        Private Sub Emp_Payslip_Earnings_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
            If e.PropertyName = "taxcodeno" Then
                ' With taxcodeno cleared the description keeps whatever it held before.
                If Me.taxcodeno.HasValue Then
                    Me.loadTaxcode(False, False)
                    Me.description = Me.Taxcode.description
                End If
            End If
        End Sub
    End Class

    Public Class propEmp_Payslip_Earnings
        Inherits MelreDorDetailBindingList(Of Emp_Payslip, Emp_Payslip_Earnings)

        Public Sub New(ps As Emp_Payslip)
            MyBase.New("payslipno", ps, Nothing)
        End Sub

        Private Sub propEmp_Leave_AddingNew(sender As Object, e As AddingNewEventArgs) Handles Me.AddingNew
            Dim c = New Emp_Payslip_Earnings()
            c._ddx = _master._ddx
            c.setPayslip(_master)
            e.NewObject = c
        End Sub
    End Class
End Namespace
