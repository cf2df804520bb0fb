' Exposes the inherited qualify entity in this namespace without adding members.
Imports DDbase

Namespace Customer
Public Class Dbqualify
	Inherits melredor.DD.Customer.Dbqualify

End Class
End Namespace
