Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Daytype unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Daytype
    Inherits DD.Employee.Emp_Daytype

End Class
End Namespace
