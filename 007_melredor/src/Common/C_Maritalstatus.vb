' Exposes the base C_Maritalstatus type in this namespace, unchanged.
Namespace Common
Public Class C_Maritalstatus
    Inherits melredor.DD.Common.C_Maritalstatus
End Class
End Namespace
