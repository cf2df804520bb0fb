/*
 * Carries one invoice line as settable DTOBase properties. These cover stock and unit links,
 * quantity, prices and line totals with and without tax, and discounts. Links to job card, sales
 * order and quote lines are each a nullable Int64 pair of header and detail numbers. The line
 * refers to its invoice through the nullable invoiceno, while serial and lot rows refer to it
 * through inv_invoice_detailno and invoicedetailno.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Invoice_Detail_DTO : DTOBase
    {
        public Int64 invoicedetailno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public decimal costprice { get; set; }
        public string description { get; set; }
        public decimal discount_perc { get; set; }
        public Nullable<Int64> invoiceno { get; set; }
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
        public string giftvoucherno { get; set; }
        public decimal discount_on_total { get; set; }
        public decimal linetotal_exc_min_totaldisc { get; set; }
        public decimal line_discount_amt { get; set; }
        public decimal linetotal_exc_notrounded { get; set; }
        public Nullable<Int64> jobcardno { get; set; }
        public Nullable<Int64> jobcarddetailno { get; set; }
        public Nullable<Int64> salesorderno { get; set; }
        public Nullable<Int64> salesorderdetailno { get; set; }
        public Nullable<Int64> quoteno { get; set; }
        public Nullable<Int64> quotedetailno { get; set; }
        /// <summary>
        /// is_grouper and group_heading are held as independent values; this class does not clear
        /// one when the other changes.
        /// </summary>
        public bool is_grouper { get; set; }
        public string group_heading { get; set; }
        public string description_long { get; set; }
        public Nullable<Int64> sending_warehouseno { get; set; }
        public bool is_return { get; set; }
        public string lot_reference { get; set; }
        public Nullable<Int64> lotno { get; set; }
        public Nullable<Int64> external_entityno { get; set; }
        public string external_id { get; set; }
        /// <summary>
        /// quantity_collected and quantity_creditnoted are decimals beside quantity, so fractional
        /// amounts fit, and this class places no bound on them relative to quantity.
        /// Inv_Invoice_Stockcollect_Detail_DTO has a decimal with the same name,
        /// quantity_collected.
        /// </summary>
        public decimal quantity_collected { get; set; }
        public decimal quantity_creditnoted { get; set; }
        public bool is_tradein { get; set; }
        public decimal last_purchase_cost { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
