Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Nature unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Nature
    Inherits DD.Employee.Emp_Nature

End Class
End Namespace
