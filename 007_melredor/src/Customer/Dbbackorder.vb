Namespace Customer
''' <summary>
''' Adds no members; all behaviour comes from the inherited class.
''' </summary>
Public Class Dbbackorder
    Inherits DD.Customer.Dbbackorder

End Class
End Namespace
