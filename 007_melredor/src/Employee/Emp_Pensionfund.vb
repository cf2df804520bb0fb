' Exposes DD.Employee.Emp_Pensionfund in this namespace without adding members.
Namespace Employee
    Public Class Emp_Pensionfund
        Inherits DD.Employee.Emp_Pensionfund
    End Class
End Namespace
