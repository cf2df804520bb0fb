Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Discipline unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Discipline
    Inherits DD.Employee.Emp_Discipline

End Class
End Namespace
