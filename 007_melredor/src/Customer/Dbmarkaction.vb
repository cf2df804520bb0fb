Imports MelreDorExtension3


Namespace Customer
''' <summary>
''' No members beyond those inherited from melredor.DD.Customer.Dbmarkaction.
''' </summary>
Public Class Dbmarkaction
    Inherits melredor.DD.Customer.Dbmarkaction
End Class
End Namespace
