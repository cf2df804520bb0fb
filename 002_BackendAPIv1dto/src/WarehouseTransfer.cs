/*
 * Describes a transfer by sending and receiving warehouse names, a request sending a barcode for a
 * transfer, and a transfer item with requested quantity and stock levels for both warehouses.
 */
using System.Collections.Generic;

namespace Backend.API.v1.dto;

public class WarehouseTransfer : DTOBase
{
    public long warehousetransferno { get; set; }
    public string description { get; set; }
    public string sending_warehousename { get; set; }
    public string receiving_warehousename { get; set; }

}

public class WarehouseTransferItemRequest
{
    public long warehousetransferno { get; set; }
    public string barcode { get; set; }

}

public class WarehouseTransferItem
{
    public long warehousetransferno { get; set; }
    public long stockno { get; set; }
    public long warehousetransfer_detailno { get; set; }
    public decimal quantity_requested { get; set; }

    public string description { get; set; }
    public string barcode { get; set; }
    public string itemcode { get; set; }

    public StockWarehouseLevel sending_warehouselevel { get; set; }
    public StockWarehouseLevel receiving_warehouselevel { get; set; }

    /// <summary>
    /// Starts as an empty list; the two single levels above stay null until set, and nothing here
    /// relates them to this list.
    /// </summary>
    public List<StockWarehouseLevel> warehouse_levels { get; set; } = new List<StockWarehouseLevel>();
}
