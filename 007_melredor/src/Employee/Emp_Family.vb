Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Family unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Family
    Inherits DD.Employee.Emp_Family

End Class
End Namespace
