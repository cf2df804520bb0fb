Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Equityact unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Equityact
    Inherits DD.Employee.Emp_Equityact

End Class
End Namespace
