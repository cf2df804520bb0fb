' Service item engine number entity adding no behaviour to its base.
Namespace Customer
Public Class Db_Serviceitem_Engineno : Inherits DD.Customer.Db_Serviceitem_Engineno

End Class
End Namespace
