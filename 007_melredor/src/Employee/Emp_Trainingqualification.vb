' Exposes DD.Employee.Emp_Trainingqualification here without adding any members.
Namespace Employee
    Public Class Emp_Trainingqualification
        Inherits DD.Employee.Emp_Trainingqualification
    End Class
End Namespace
