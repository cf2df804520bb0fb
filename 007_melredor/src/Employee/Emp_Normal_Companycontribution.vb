' Validates an employee's company contribution line. It also supplies the employee's list of such
' lines, keyed by employeeno, whose new entries carry the employee's context and are linked to
' that employee.
Namespace Employee


Public Class Emp_Normal_Companycontribution
    Inherits DD.Employee.Emp_Normal_Companycontribution
    Implements IDetailObject(Of Employees)

    Public Sub setParent(ob As Employees) Implements IDetailObject(Of Employees).setParent
        setEmployee(ob)
    End Sub

    ''' <summary>
    ''' Errors are cleared first and checking stops at the first missing account, so at most one
    ''' column error is set; with both missing, only glaccno is flagged.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        If glaccno Is Nothing Then
            SetColumnError("glaccno", "GL Account Required")
            Return False
        End If
        If payment_glaccno Is Nothing Then
            SetColumnError("payment_glaccno", "GL Payment Account Required")
            Return False
        End If

        Return True
    End Function

End Class

Public Class propEmp_Normal_Companycontribution
    Inherits MelreDorDetailBindingList(Of Employees, Emp_Normal_Companycontribution)

    Public Sub New(stm As Employees)
        MyBase.New("employeeno", stm, Nothing)
    End Sub

    Private Sub _AddingNew(sender As Object, e As ComponentModel.AddingNewEventArgs) Handles Me.AddingNew
        Dim contribution As New Emp_Normal_Companycontribution()
        contribution._ddx = _master._ddx
        contribution.setEmployee(_master)
        e.NewObject = contribution
    End Sub
End Class

End Namespace
