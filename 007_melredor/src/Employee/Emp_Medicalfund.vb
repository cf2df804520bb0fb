Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Medicalfund unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Medicalfund
    Inherits DD.Employee.Emp_Medicalfund

End Class
End Namespace
