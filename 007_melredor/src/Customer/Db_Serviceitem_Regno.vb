' Adds nothing to the inherited DD.Customer.Db_Serviceitem_Regno class.
Namespace Customer
Public Class Db_Serviceitem_Regno
    Inherits DD.Customer.Db_Serviceitem_Regno

End Class
End Namespace
