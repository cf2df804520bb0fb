' Re-declares the inherited DD type in this namespace, adding no members.
Namespace Employee
Public Class Emp_Payments
Inherits [melredor].DD.Employee.Emp_Payments

End Class
End Namespace
