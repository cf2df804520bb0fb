' Subclasses the shared database info entity without adding members.
Namespace Common
Public Class C_Database_Info
    Inherits DD.Common.C_Database_Info

End Class
End Namespace
