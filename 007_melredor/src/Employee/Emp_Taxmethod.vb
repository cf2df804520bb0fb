Namespace Employee
    ''' <summary>
    ''' Adds nothing of its own; every field comes from the DD base class.
    ''' </summary>
    Public Class Emp_Taxmethod
        Inherits DD.Employee.Emp_Taxmethod
    End Class
End Namespace
