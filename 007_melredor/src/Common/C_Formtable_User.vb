' Makes the base C_Formtable_User type available here, adding nothing.
Namespace Common
Public Class C_Formtable_User
    Inherits melredor.DD.Common.C_Formtable_User
End Class
End Namespace
