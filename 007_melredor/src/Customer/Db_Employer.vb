' Exposes the generated employer entity under the Customer namespace without adding behaviour.
Namespace Customer
    Public Class Db_Employer
        Inherits DD.Customer.Db_Employer
    End Class
End Namespace
