Imports MelreDorExtension3


Namespace Customer
''' <summary>
''' No members beyond those inherited from melredor.DD.Customer.Dbmarketingtype1.
''' </summary>
Public Class Dbmarketingtype1
    Inherits melredor.DD.Customer.Dbmarketingtype1
End Class
End Namespace
