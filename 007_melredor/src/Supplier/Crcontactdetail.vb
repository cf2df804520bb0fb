' Supplier contact entity adding nothing beyond its generated base.
Namespace Supplier
Public Class Crcontactdetail
    Inherits melredor.DD.Supplier.Crcontactdetail

End Class
End Namespace
