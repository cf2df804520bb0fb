Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Itemsissued unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Itemsissued
    Inherits DD.Employee.Emp_Itemsissued

End Class
End Namespace
