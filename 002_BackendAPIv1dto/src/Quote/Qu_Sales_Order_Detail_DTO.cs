/*
 * Carries one sales order line as auto-properties on a DTOBase subclass, with no logic; the
 * several quantity_ decimals are stored side by side, and nothing here keeps them within quantity.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
#nullable enable
    public class Qu_Sales_Order_Detail_DTO : DTOBase
    {
        public long salesorderdetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public decimal costprice { get; set; }
        public string? description { get; set; }
        /// <summary>
        /// Only discount_perc is stored, with no amount alongside it, and nothing here applies it
        /// to unitprice_exc or the line totals.
        /// </summary>
        public decimal discount_perc { get; set; }
        public decimal linetotal_exc { get; set; }
        public decimal linetotal_inc { get; set; }
        public string? lookupcode { get; set; }
        public string? note { get; set; }
        /// <summary>
        /// orderer defaults to 0 when unset.
        /// </summary>
        public int orderer { get; set; }
        /// <summary>
        /// With quantity 5, quantity_invoiced 3 and quantity_cancelled 1, the DTO holds all three
        /// as given; any remaining count must be worked out by the caller.
        /// </summary>
        public decimal quantity { get; set; }
        public Int64? salesorderno { get; set; }
        public Int64? stock_unitno { get; set; }
        public Int64? stockno { get; set; }
        public decimal unitprice_exc { get; set; }
        public decimal unitprice_inc { get; set; }
        public decimal vatamount { get; set; }
        /// <summary>
        /// The tax key on this line is named vattypeno, unlike the vatno used in other DTOs here.
        /// </summary>
        public Int64? vattypeno { get; set; }
        public bool is_proforma_print { get; set; }
        public decimal quantity_invoiced { get; set; }
        public decimal quantity_allocated { get; set; }
        public bool is_invoice_now { get; set; }
        public decimal quantity_onorder_allocated { get; set; }
        public Int64? sending_warehouseno { get; set; }
        public bool is_grouper { get; set; }
        public string? group_heading { get; set; }
        public string? description_long { get; set; }
        public decimal quantity_cancelled { get; set; }
        public decimal quantity_packed { get; set; }
        public bool is_return { get; set; }
        public Int64? inv_rule_actionno { get; set; }
        public string? lot_reference { get; set; }
        public Int64? lotno { get; set; }
        public bool is_prepticket_printed { get; set; }
        public bool is_tradein { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
