/*
 * Describes a stock item with two prices, global quantities and warehouse levels, and a request
 * setting a new on-hand quantity for one stock item in one warehouse.
 */
using System.Collections.Generic;

namespace Backend.API.v1.dto;

public class StockInfo
{
    public long stockno { get; set; }
    public string ItemCode { get; set; }
    public string ItemName { get; set; }

    public decimal Price10Incl { get; set; }
    public decimal Price10Excl { get; set; }

    public decimal GlobalOnHand { get; set; }
    public decimal GlobalOnOrder { get; set; }
    public decimal GlobalPendingOnOrder { get; set; }

    /// <summary>
    /// Null until assigned; nothing in this class ties it to any entry of WarehouseLevels.
    /// </summary>
    public StockWarehouseLevel DefaultWarehouseLevel { get; set; }

    /// <summary>
    /// A newly constructed StockInfo gets an empty list here rather than null.
    /// </summary>
    public List<StockWarehouseLevel> WarehouseLevels { get; set; } = new List<StockWarehouseLevel>();

}

public class StockWarehouseLevel
{
    public long warehouseno { get; set; }
    public string WarehouseName { get; set; }
    public decimal OnHand { get; set; }
    public decimal OnOrder { get; set; }
    public decimal PendingOnOrder { get; set; }
    public decimal InTransit { get; set; }
}

public class AdjustStockItemOnHand
{
    public long stockno { get; set; }
    public long warehouseno { get; set; }
    public decimal NewOnHand { get; set; }
}
