' Re-declares the inherited DD type in this namespace, adding no members.
Namespace Employee
Public Class Emp_Paycommission
Inherits [melredor].DD.Employee.Emp_Paycommission
End Class
End Namespace
