' Business form entity; all data and behaviour come from its base.
Namespace Common
Public Class C_Businessform
    Inherits melredor.DD.Common.C_Businessform

End Class
End Namespace
