' Exposes DD.Employee.Emp_Trainingcourse in this namespace without adding members.
Namespace Employee
    Public Class Emp_Trainingcourse
        Inherits DD.Employee.Emp_Trainingcourse
    End Class
End Namespace
