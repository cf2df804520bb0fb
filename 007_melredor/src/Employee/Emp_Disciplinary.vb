Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Disciplinary unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Disciplinary
    Inherits DD.Employee.Emp_Disciplinary

End Class
End Namespace
