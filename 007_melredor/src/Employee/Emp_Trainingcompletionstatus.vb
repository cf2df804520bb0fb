' Exposes DD.Employee.Emp_Trainingcompletionstatus here without adding any members.
Namespace Employee
    Public Class Emp_Trainingcompletionstatus
        Inherits DD.Employee.Emp_Trainingcompletionstatus
    End Class
End Namespace
