/*
 * Holds one order line linked by the nullable orderno, with quantity, quantity_arrived and
 * quantity_cancelled kept as separate decimals that the class never compares, so arrived plus
 * cancelled can exceed quantity without error. Prices and totals exist both with and without tax,
 * and nothing recomputes them when quantity changes.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Order_Detail_DTO : DTOBase
    {
        public long orderdetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public decimal discount_amount { get; set; }
        public decimal discount_perc { get; set; }
        public decimal line_total_exc { get; set; }
        public decimal line_total_inc { get; set; }
        public long? orderno { get; set; }
        public decimal quantity { get; set; }
        public decimal quantity_arrived { get; set; }
        public decimal quantity_cancelled { get; set; }
        /// <summary>
        /// quantity_mainunit is stored alongside quantity and unitno; no conversion between units
        /// happens here.
        /// </summary>
        public decimal quantity_mainunit { get; set; }
        public long? stockno { get; set; }
        public decimal unit_price_exc { get; set; }
        public decimal unit_price_inc { get; set; }
        public long? unitno { get; set; }
        public decimal vat_amount { get; set; }
        public long? vatno { get; set; }
        public long? projectno { get; set; }
        public string description_long { get; set; }
        public long? jobdetailno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
