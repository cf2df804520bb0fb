' Computer client entity; all data and behaviour come from its base.
Namespace Common
Public Class C_Computerclients
    Inherits melredor.DD.Common.C_Computerclients

End Class
End Namespace
