' Extends the generated sent-email base class without adding members.
Namespace Common
Public Class C_Sent_Email
    Inherits melredor.DD.Common.C_Sent_Email

End Class
End Namespace
