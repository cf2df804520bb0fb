Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Garnisheepayments unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Garnisheepayments
    Inherits DD.Employee.Emp_Garnisheepayments

End Class
End Namespace
