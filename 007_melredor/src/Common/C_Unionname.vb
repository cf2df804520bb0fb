' Extends the generated C_Unionname base class without adding members.
Namespace Common
Public Class C_Unionname
    Inherits melredor.DD.Common.C_Unionname

End Class
End Namespace
