' Exposes the base C_Functions type in this namespace, unchanged.
Namespace Common
Public Class C_Functions
    Inherits melredor.DD.Common.C_Functions
End Class
End Namespace
