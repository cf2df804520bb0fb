/*
 * Holds one received line, tied to its header by the nullable grvno and, when set, to an order
 * line by orderdetailno, which matches St_Order_Detail_DTO's key by name. Expected and arrived
 * quantities sit side by side, and discount is held as an amount, its vat, a line amount, a line
 * amount incl and a percent, which nothing here reconciles. The using directive sits inside the
 * namespace; that only changes where the name System is resolved, not the types used.
 */
namespace Backend.API.v1.dto.Stock
{
    using System;

    public class St_Goods_Receiving_Detail_DTO : DTOBase
    {
        public long grvdetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public decimal costprice { get; set; }
        public decimal courier_cost { get; set; }
        public string description { get; set; }
        public decimal discount_amount { get; set; }
        public decimal discount_amount_vat { get; set; }
        public decimal discount_amount_line { get; set; }
        public decimal discount_amount_line_incl { get; set; }
        public decimal discount_perc { get; set; }
        public long? grvno { get; set; }
        public decimal line_total_exc { get; set; }
        public decimal line_total_inc { get; set; }
        public long? orderdetailno { get; set; }
        public decimal quantity_arrived { get; set; }
        public decimal quantity_expected { get; set; }
        public long? stockno { get; set; }
        public decimal unit_price_exc { get; set; }
        public decimal unit_price_inc { get; set; }
        public long? unitno { get; set; }
        public decimal vat_amount { get; set; }
        public long? vatno { get; set; }
        public decimal currency_amount_exc { get; set; }
        /// <summary>
        /// linetotal_exc_notrounded keeps the unrounded figure next to line_total_exc; neither is
        /// derived from the other in this class.
        /// </summary>
        public decimal linetotal_exc_notrounded { get; set; }
        public decimal courier_cost_taxamount { get; set; }
        public long? projectno { get; set; }
        public string lot_reference { get; set; }
        public DateTime? lot_expiry { get; set; }
        public long? lotno { get; set; }
        public long? receiving_warehouseno { get; set; }
        public long? accountno_stock { get; set; }
        public int label_count { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
