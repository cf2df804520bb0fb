' Makes the base C_Import type available here, adding nothing.
Namespace Common
Public Class C_Import
    Inherits melredor.DD.Common.C_Import
End Class
End Namespace
