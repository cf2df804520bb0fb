/*
 * Sends a stock number with a decimal quantity; the response returns a purchase order number and a
 * quantity.
 */
namespace Backend.API.v1.dto;

public class PurchaseOrderAddToPending
{
    public long stockno { get; set; }
    public decimal quantity { get; set; }

}
public class PurchaseOrderAddToPending_Response
{
    public long purchase_orderno { get; set; }
    public decimal quantity { get; set; }

}
