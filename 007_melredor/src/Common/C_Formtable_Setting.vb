' Exposes the base C_Formtable_Setting type here with no added members.
Namespace Common
Public Class C_Formtable_Setting
    Inherits melredor.DD.Common.C_Formtable_Setting
End Class
End Namespace
