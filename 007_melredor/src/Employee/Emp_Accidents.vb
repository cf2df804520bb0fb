Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Accidents unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Accidents
    Inherits DD.Employee.Emp_Accidents

End Class
End Namespace
