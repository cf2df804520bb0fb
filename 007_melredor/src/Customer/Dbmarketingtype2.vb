Imports MelreDorExtension3


Namespace Customer
''' <summary>
''' No members beyond those inherited from melredor.DD.Customer.Dbmarketingtype2.
''' </summary>
Public Class Dbmarketingtype2
    Inherits melredor.DD.Customer.Dbmarketingtype2
End Class
End Namespace
