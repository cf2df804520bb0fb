Namespace Employee

''' <summary>
''' Inherits DD.Employee.Emp_Deductioncodes unchanged and exposes it under melredor.Employee.
''' </summary>
Public Class Emp_Deductioncodes
    Inherits DD.Employee.Emp_Deductioncodes

End Class
End Namespace
