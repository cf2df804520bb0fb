' Re-exposes melredor.DD.Common.C_Creditcardname under Common without adding or overriding any
' members.
Namespace Common
Public Class C_Creditcardname
    Inherits melredor.DD.Common.C_Creditcardname

End Class
End Namespace
