/*
 * Describes a stock take for display, a request sending a barcode for a stocktakeno, its response
 * with item details, count, onhand and increase_qty, and a count for one stock item.
 */
namespace Backend.API.v1.dto;

public class StockTake
{
    public long StockTakeNo { get; set; }
    /// <summary>
    /// A string kept beside the long StockTakeNo; nothing here keeps the two in step.
    /// </summary>
    public string StockTakeNo_NiceID { get; set; }
    public string Description { get; set; }
    public string WarehouseName { get; set; }
}


public class StockTakeCheckOneRequest
{
    public long stocktakeno { get; set; }
    public string barcode { get; set; }
}

public class StockTakeCheckOneResponse
{
    public long stocktakeno { get; set; }
    public long stockno { get; set; }
    public decimal count { get; set; }

    public string description { get; set; }
    public string barcode { get; set; }
    public string itemcode { get; set; }


    public decimal onhand { get; set; }
    public decimal increase_qty { get; set; }

}


public class StockTakeCountOne
{
    public long stocktakeno { get; set; }
    public long stockno { get; set; }
    public decimal count { get; set; }
}
