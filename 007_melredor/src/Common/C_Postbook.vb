' Makes the base C_Postbook type available here, adding nothing.
Namespace Common
Public Class C_Postbook
    Inherits melredor.DD.Common.C_Postbook
End Class
End Namespace
