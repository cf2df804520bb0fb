Imports MelreDorExtension3


Namespace Customer
''' <summary>
''' No members beyond those inherited from melredor.DD.Customer.Dbmarkactiontrn.
''' </summary>
Public Class Dbmarkactiontrn
    Inherits melredor.DD.Customer.Dbmarkactiontrn
End Class
End Namespace
