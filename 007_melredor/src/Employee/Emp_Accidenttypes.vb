Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Accidenttypes unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Accidenttypes
    Inherits DD.Employee.Emp_Accidenttypes

End Class
End Namespace
