' Adds nothing to the inherited DD.Customer.Db_Serviceitem_Serieno class.
Namespace Customer
Public Class Db_Serviceitem_Serieno
    Inherits DD.Customer.Db_Serviceitem_Serieno

End Class
End Namespace
