' Subclass of melredor.DD.Stock.Stock_Volume_Discount that adds no members.
Namespace Stock
Public Class Stock_Volume_Discount
    Inherits melredor.DD.Stock.Stock_Volume_Discount

End Class
End Namespace
