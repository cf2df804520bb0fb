' Customer opening-balance entity that adds nothing to its DD.Customer.Dbopeningbal base.
Namespace Customer
Public Class Dbopeningbal
    Inherits DD.Customer.Dbopeningbal

End Class

End Namespace
