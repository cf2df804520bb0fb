/*
 * Carries one line of a credit note as settable DTOBase properties: stock and unit links,
 * quantities, unit and line prices with and without tax, discounts, and lot and gift voucher
 * references. The line points to its header through the nullable creditnoteno. Lot and serial rows
 * point back to it through creditnotedetailno.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Creditnote_Detail_DTO : DTOBase
    {
        public Int64 creditnotedetailno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public decimal costprice { get; set; }
        public Nullable<Int64> creditnoteno { get; set; }
        public string description { get; set; }
        public decimal linetotal_exc { get; set; }
        public decimal linetotal_inc { get; set; }
        public string lookupcode { get; set; }
        public string note { get; set; }
        public int orderer { get; set; }
        public decimal quantity { get; set; }
        public Nullable<Int64> stock_unitno { get; set; }
        public Nullable<Int64> stockno { get; set; }
        public decimal unitprice_exc { get; set; }
        public decimal unitprice_inc { get; set; }
        public decimal vatamount { get; set; }
        public Nullable<Int64> vattypeno { get; set; }
        public decimal invoice_qty { get; set; }
        public decimal discount_perc { get; set; }
        public decimal line_discount_amt { get; set; }
        public decimal discount_on_total { get; set; }
        /// <summary>
        /// linetotal_exc_min_totaldisc, linetotal_exc_notrounded and linetotal_exc are stored as
        /// separate decimals; none of them is derived from another in this class.
        /// </summary>
        public decimal linetotal_exc_min_totaldisc { get; set; }
        public decimal linetotal_exc_notrounded { get; set; }
        public Nullable<Int64> receiving_warehouseno { get; set; }
        public string lot_reference { get; set; }
        public Nullable<Int64> lotno { get; set; }
        public string description_long { get; set; }
        /// <summary>
        /// is_return defaults to false when not set.
        /// </summary>
        public bool is_return { get; set; }
        public string giftvoucherno { get; set; }
        public decimal last_purchase_cost { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
