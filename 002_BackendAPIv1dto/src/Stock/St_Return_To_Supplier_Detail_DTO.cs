/*
 * Holds one return line, linked by the nullable rtsno and, when set, to a received line through
 * grvdetailno. quantity and quantity_moved are separate decimals that the class never compares,
 * and the fields priced with and without tax are stored rather than computed, so changing one
 * leaves the others untouched.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Return_To_Supplier_Detail_DTO : DTOBase
    {
        public long rtsdetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public decimal costprice { get; set; }
        public string description { get; set; }
        public decimal discount_amount { get; set; }
        public decimal discount_perc { get; set; }
        public decimal line_total_exc { get; set; }
        public decimal line_total_inc { get; set; }
        public decimal quantity { get; set; }
        public long? rtsno { get; set; }
        public long? grvdetailno { get; set; }
        public long? stockno { get; set; }
        public decimal unit_price_exc { get; set; }
        public decimal unit_price_inc { get; set; }
        public long? unitno { get; set; }
        public decimal vat_amount { get; set; }
        public long? vatno { get; set; }
        public long? sending_warehouseno { get; set; }
        public string lot_reference { get; set; }
        public long? lotno { get; set; }
        public decimal quantity_moved { get; set; }
        /// <summary>
        /// accountno_stock is nullable, so a line may carry no account at all.
        /// </summary>
        public long? accountno_stock { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
