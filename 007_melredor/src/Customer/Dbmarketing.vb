Imports MelreDorExtension3


Namespace Customer
''' <summary>
''' No members beyond those inherited from melredor.DD.Customer.Dbmarketing.
''' </summary>
Public Class Dbmarketing
    Inherits melredor.DD.Customer.Dbmarketing
End Class
End Namespace
