' Holds an employee's standing deduction line. The line validates its account and amount, and
' copies its description from a chosen tax code. propEmp_Normal_Deductions lists an employee's
' lines keyed by employeeno and gives new lines the employee's context and link.
Namespace Employee

Public Class Emp_Normal_Deductions
    Inherits DD.Employee.Emp_Normal_Deductions
    Implements IDetailObject(Of Employees)


    Public Sub setParent(ob As Employees) Implements IDetailObject(Of Employees).setParent
        setEmployee(ob)
    End Sub

    ''' <summary>
    ''' Stops at the first failure, so a missing account is reported before a negative amount. An
    ''' amount of exactly 0 passes, and each message names the deduction by its description.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()
        If glaccno Is Nothing Then
            SetColumnError("glaccno", $"GL Account Required - Deduction {description}")
            Return False
        End If
        If amount < 0 Then
            SetColumnError("amount", $"Amount must be > 0 - Deduction {description}")
            Return False
        End If

        Return True
    End Function

    Private Sub Emp_Normal_Deductions_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Choosing a tax code overwrites description with that code's description; clearing
        ' taxcodeno leaves description as it was.
        If e.PropertyName = "taxcodeno" Then
            If taxcodeno IsNot Nothing Then
                loadTaxcode(False, False)
                description = Taxcode.description
            End If
        End If

    End Sub
End Class

Public Class propEmp_Normal_Deductions
    Inherits MelreDorDetailBindingList(Of Employees, Emp_Normal_Deductions)

    Public Sub New(stm As Employees)
        MyBase.New("employeeno", stm, Nothing)
    End Sub

    Private Sub _AddingNew(sender As Object, e As ComponentModel.AddingNewEventArgs) Handles Me.AddingNew
        Dim deduction As New Emp_Normal_Deductions()
        deduction._ddx = _master._ddx
        deduction.setEmployee(_master)
        e.NewObject = deduction
    End Sub
End Class
End Namespace
