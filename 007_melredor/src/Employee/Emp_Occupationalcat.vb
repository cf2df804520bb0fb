' Re-declares the inherited DD type in this namespace, adding no members.
Namespace Employee
Public Class Emp_Occupationalcat
Inherits [melredor].DD.Employee.Emp_Occupationalcat
End Class
End Namespace
