' Exposes the inherited race entity in this namespace without adding members.
Imports DDbase

Namespace Customer
Public Class Dbrace
	Inherits melredor.DD.Customer.Dbrace

End Class
End Namespace
