' Exposes the base C_Projects type in this namespace, unchanged.
Namespace Common
Public Class C_Projects
    Inherits melredor.DD.Common.C_Projects
End Class
End Namespace
