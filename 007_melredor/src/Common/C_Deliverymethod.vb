' Subclasses the shared delivery method entity without adding members.
Namespace Common
Public Class C_Deliverymethod
    Inherits DD.Common.C_Deliverymethod


End Class
End Namespace
