' Exposes DD.Employee.Emp_Vehicle in this namespace without adding members.
Namespace Employee
    Public Class Emp_Vehicle
        Inherits DD.Employee.Emp_Vehicle
    End Class
End Namespace
