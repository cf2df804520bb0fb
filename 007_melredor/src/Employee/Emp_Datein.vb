Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Datein unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Datein
    Inherits DD.Employee.Emp_Datein

End Class
End Namespace
