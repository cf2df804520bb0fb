' Exposes the base C_Formtable type in this namespace, unchanged.
Namespace Common
Public Class C_Formtable
    Inherits melredor.DD.Common.C_Formtable
End Class
End Namespace
