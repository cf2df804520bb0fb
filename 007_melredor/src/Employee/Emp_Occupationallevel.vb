' Re-declares the inherited DD type in this namespace, adding no members.
Namespace Employee
Public Class Emp_Occupationallevel
Inherits [melredor].DD.Employee.Emp_Occupationallevel
End Class
End Namespace
