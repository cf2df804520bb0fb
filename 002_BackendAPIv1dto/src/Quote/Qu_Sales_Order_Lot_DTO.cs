/*
 * Holds one lot allocation for an order line as auto-properties on a DTOBase subclass, with no
 * logic; lot_reference and lotno are both kept, and nothing here keeps them in step.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
#nullable enable
    public class Qu_Sales_Order_Lot_DTO : DTOBase
    {
        public long salesorderlotno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? salesorderdetailno { get; set; }
        public string? lot_reference { get; set; }
        public Int64? lotno { get; set; }
        /// <summary>
        /// The four quantity fields default to 0 and are not checked against each other.
        /// </summary>
        public decimal quantity { get; set; }
        public decimal quantity_invoiced { get; set; }
        public decimal quantity_allocated { get; set; }
        public decimal quantity_packed { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
