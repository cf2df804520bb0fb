Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Deductions unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Deductions
    Inherits DD.Employee.Emp_Deductions

End Class
End Namespace
