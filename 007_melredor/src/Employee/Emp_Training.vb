' Exposes DD.Employee.Emp_Training in this namespace without adding members.
Namespace Employee
    Public Class Emp_Training
        Inherits DD.Employee.Emp_Training
    End Class
End Namespace
