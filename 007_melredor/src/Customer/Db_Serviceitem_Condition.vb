' Service item condition entity adding no behaviour to its base class.
Namespace Customer
Public Class Db_Serviceitem_Condition : Inherits DD.Customer.Db_Serviceitem_Condition

End Class
End Namespace
