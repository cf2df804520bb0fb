' Holds an employee's standing earning line. Init gives the line a context and defaults its GL
' account from the gl.acc.salary setting, and isValid checks the account and the amount. Choosing
' a tax code copies that code's description. propEmp_Normal_Earnings lists an employee's earnings
' keyed by employeeno and prepares new lines through Init.
Namespace Employee

Public Class Emp_Normal_Earnings
    Inherits DD.Employee.Emp_Normal_Earnings
    Implements IDetailObject(Of Employees)

    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        ' A setting of 0 counts as absent and leaves glaccno unset, which isValid then rejects; a
        ' setting of 4000 makes glaccno 4000.
        If ddx.Config.getConfigInt("gl.acc.salary") <> 0 Then
            glaccno = ddx.Config.getConfigInt("gl.acc.salary")
        End If
    End Sub

    Public Sub setParent(ob As Employees) Implements IDetailObject(Of Employees).setParent
        setEmployee(ob)
    End Sub

    ''' <summary>
    ''' Returns False at the first failure: a missing account comes before a negative amount, and 0
    ''' passes.
    ''' </summary>
    Public Function isValid() As Boolean
        ClearErrors()
        If glaccno Is Nothing Then
            SetColumnError("glaccno", $"GL Account Required - Earning {description}")
            Return False
        End If
        If amount < 0 Then
            SetColumnError("amount", $"Amount must be > 0 - Earning {description}")
            Return False
        End If

        Return True
    End Function

    Private Sub Emp_Normal_Earnings_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "taxcodeno" Then
            If taxcodeno IsNot Nothing Then
                loadTaxcode(False, False)
                description = Taxcode.description
            End If
        End If

    End Sub
End Class

Public Class propEmp_Normal_Earnings
    Inherits MelreDorDetailBindingList(Of Employees, Emp_Normal_Earnings)

    Public Sub New(stm As Employees)
        MyBase.New("employeeno", stm, Nothing)
    End Sub

    ''' <summary>
    ''' Unlike the deduction and contribution lists, the context arrives through Init, which also
    ''' applies the salary account default before the employee link is set.
    ''' </summary>
    Private Sub propEmp_Leave_AddingNew(sender As Object, e As ComponentModel.AddingNewEventArgs) Handles Me.AddingNew
        Dim earning As New Emp_Normal_Earnings()
        earning.Init(_master._ddx)
        earning.setEmployee(_master)
        e.NewObject = earning
    End Sub
End Class

End Namespace
