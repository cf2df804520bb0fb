' Holds the short string codes for sales order payment type and stock allocation settings as
' constants in sealed classes, so callers compare against names instead of literals.
Namespace Quote
Public NotInheritable Class SalesOrderPayTypes
    Public Const Cash = "C"
    Public Const OnAccount = "A"   ' account
End Class

Public NotInheritable Class SalesOrderStockAllocationMode
    Public Const Advanced = "A"
    Public Const Easy = "E"
End Class

Public NotInheritable Class SalesOrderStockAllocationPerLocation
    Public Const GlobalStock = "G"
    Public Const WarehouseStock = "W"
End Class

''' <summary>
''' Uses the same letters as the stock variant, but is a separate class for on-order allocation.
''' </summary>
Public NotInheritable Class SalesOrderOnOrderAllocationPerLocation
    Public Const [Global] = "G"
    Public Const Warehouse = "W"
End Class

Public NotInheritable Class SalesOrderAutoStockAllocationMode
    Public Const Manual = "manual"
    Public Const OldestFirst = "oldest"
    Public Const EnoughStock = "enoughstock"
End Class
End Namespace
