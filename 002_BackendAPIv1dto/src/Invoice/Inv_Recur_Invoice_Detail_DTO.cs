/*
 * Carries one line of a recurring invoice, linked to its header by the nullable recurinvoiceno,
 * with stock and unit links, quantity, prices, totals with and without tax, and grouping fields.
 * Apart from its own key and recurinvoiceno, every field here also appears in
 * Inv_Invoice_Detail_DTO, which adds job card, order, quote, lot and warehouse links.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Recur_Invoice_Detail_DTO : DTOBase
    {
        public Int64 recurinvoicedetailno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> recurinvoiceno { get; set; }
        public string description { get; set; }
        public decimal discount_perc { get; set; }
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
        public bool is_grouper { get; set; }
        public string group_heading { get; set; }
        public string description_long { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
