Namespace Customer
''' <summary>
''' Adds no members; all behaviour comes from the inherited class.
''' </summary>
Public Class Db_Webgroup
    Inherits DD.Customer.Db_Webgroup

End Class
End Namespace
