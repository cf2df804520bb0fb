Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Equitygroup unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Equitygroup
    Inherits DD.Employee.Emp_Equitygroup

End Class
End Namespace
