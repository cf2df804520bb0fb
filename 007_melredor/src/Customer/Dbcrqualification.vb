Namespace Customer
''' <summary>
''' No members beyond those inherited from melredor.DD.Customer.Dbcrqualification.
''' </summary>
Public Class Dbcrqualification
    Inherits melredor.DD.Customer.Dbcrqualification

End Class
End Namespace
