' Wraps an employee's standing fringe benefit rows. Each row can attach to its Employees parent
' and checks its required accounts. The binding list builds new rows that are already tied to the
' master employee.
Namespace Employee
Public Class Emp_Normal_Fringebenefit
Inherits [melredor].DD.Employee.Emp_Normal_Fringebenefit
Implements IDetailObject(Of Employees)

    Public Sub setParent(ob As Employees) Implements IDetailObject(Of Employees).setParent
        Me.setEmployee(ob)
    End Sub

    ''' <summary>
    ''' Checks stop at the first missing field, so at most one column error is set. A row lacking
    ''' both the tax code and the GL account reports only the tax code.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        If Not Me.taxcodeno.HasValue Then
            SetColumnError("taxcodeno", "Tax Code Required")
            Return false
        End If

        If Not Me.glaccno.HasValue Then
            SetColumnError("glaccno", "GL Account Required")
            Return false
        End If

        If Not Me.payment_glaccno.HasValue Then
            SetColumnError("payment_glaccno", "GL Payment Account Required")
            Return false
        End If


        Return true
    End Function
End Class

Public Class propEmp_Normal_Fringebenefit
    Inherits MelreDorDetailBindingList(Of Employees, Emp_Normal_Fringebenefit)

    Public Sub New(stm As Employees)
        MyBase.New("employeeno", stm)
        AddHandler Me.AddingNew, AddressOf _AddingNew
    End Sub

    ''' <summary>
    ''' Copies the master's context and employee link into each new row, so the row is ready before
    ''' the caller edits it.
    ''' </summary>
    Private Sub _AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs)
        Dim it As New Emp_Normal_Fringebenefit
        it._ddx = Me._master._ddx
        it.setEmployee(Me._master)
        e.NewObject = it
    End Sub
End Class

End Namespace
