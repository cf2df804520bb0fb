' Exposes the inherited pay-method entity in this namespace without adding members.
Imports DDbase

Namespace Customer
Public Class Dbpaymethod
    Inherits melredor.DD.Customer.Dbpaymethod

End Class
End Namespace
