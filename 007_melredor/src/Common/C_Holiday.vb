' Exposes the base C_Holiday type in this namespace, unchanged.
Namespace Common
Public Class C_Holiday
    Inherits melredor.DD.Common.C_Holiday
End Class
End Namespace
