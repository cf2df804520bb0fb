' Business type entity; all data and behaviour come from its base.
Namespace Common
Public Class C_Businesstypes
    Inherits melredor.DD.Common.C_Businesstypes

End Class
End Namespace
