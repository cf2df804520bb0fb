Namespace Customer
''' <summary>
''' No members beyond those inherited from melredor.DD.Customer.Dbdetaillinkedallocation.
''' </summary>
Public Class Dbdetaillinkedallocation
    Inherits melredor.DD.Customer.Dbdetaillinkedallocation

End Class
End Namespace
