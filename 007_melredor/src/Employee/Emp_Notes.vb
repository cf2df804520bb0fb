' Re-declares the inherited DD type in this namespace, adding no members.
Namespace Employee
Public Class Emp_Notes
Inherits [melredor].DD.Employee.Emp_Notes

End Class
End Namespace
