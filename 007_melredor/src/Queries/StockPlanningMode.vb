' Stock planning mode choices: Item, Supplier or Warehouse.
Namespace Queries
Public Enum StockPlanningMode
    Item
    Supplier
    Warehouse
End Enum
End Namespace
