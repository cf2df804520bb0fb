' Re-declares the inherited DD type in this namespace, adding no members.
Namespace Employee
Public Class Emp_Paybonus
Inherits [melredor].DD.Employee.Emp_Paybonus

End Class
End Namespace
