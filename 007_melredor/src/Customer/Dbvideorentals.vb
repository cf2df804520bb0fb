Imports DDbase

Namespace Customer
''' <summary>
''' Exposes the inherited video-rentals entity in this namespace without adding members.
''' </summary>
Public Class Dbvideorentals
	Inherits melredor.DD.Customer.Dbvideorentals

End Class
End Namespace
