Namespace Customer
''' <summary>
''' No members beyond those inherited from melredor.DD.Customer.Dbcrage.
''' </summary>
Public Class Dbcrage
    Inherits melredor.DD.Customer.Dbcrage

End Class
End Namespace
