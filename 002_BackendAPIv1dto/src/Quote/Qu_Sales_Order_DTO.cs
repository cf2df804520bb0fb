/*
 * Holds one sales order as flat auto-properties on a DTOBase subclass, with no methods or
 * validation. Totals, the deposit fields and the many bool flags are set independently. Any
 * consistency between them, such as total_exc plus vat_amount matching total_inc, is left to the
 * code that fills the object. Int64? references can be null, while bool and decimal members
 * default to false and 0.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
#nullable enable
    public class Qu_Sales_Order_DTO : DTOBase
    {
        public long salesorderno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// paytype is the only string here declared without ?, so under the enabled nullable
        /// context the compiler treats reads of it as non-null.
        /// </summary>
        public string paytype { get; set; }
        public Int64? customerno { get; set; }
        public string? customer_orderno { get; set; }
        public DateTime? orderdate { get; set; }
        public Int64? edit_userno { get; set; }
        public DateTime? edit_date { get; set; }
        public Int64? repno { get; set; }
        public Int64? rep2no { get; set; }
        public Int64? employeeno { get; set; }
        public bool can_be_fulfilled { get; set; }
        public bool is_complete { get; set; }
        public Int64? salesorderstatusno { get; set; }
        public Int64? status2no { get; set; }
        public string? note { get; set; }
        public decimal total_exc { get; set; }
        public decimal total_inc { get; set; }
        public decimal vat_amount { get; set; }
        public Int64? branchno { get; set; }
        public string? contact_number { get; set; }
        public string? contact_email { get; set; }
        public string? contact_name { get; set; }
        public string? customer_address { get; set; }
        /// <summary>
        /// is_confirmed, is_cancelled and is_complete are separate flags; nothing here prevents
        /// more than one being true at once.
        /// </summary>
        public bool is_confirmed { get; set; }
        public bool is_cancelled { get; set; }
        public DateTime? followupdate { get; set; }
        public Int64? quoteno { get; set; }
        public DateTime? estimated_time_arrival { get; set; }
        public bool is_print_proforma { get; set; }
        public bool has_stock_allocated { get; set; }
        public Int64? taxsystemno { get; set; }
        public string? webshop_order_id { get; set; }
        public DateTime? webshop_updated { get; set; }
        public string? customer_delivery_address { get; set; }
        public string? customer_delivery_trackingno { get; set; }
        public bool use_freehand_detail { get; set; }
        public string? freehand_detail_description { get; set; }
        public Int64? sending_warehouseno { get; set; }
        public Int64? packing_warehouseno { get; set; }
        public Int64? projectno { get; set; }
        public bool is_deposit_paid { get; set; }
        public decimal deposit_amount_paid { get; set; }
        public Int64? currencyno { get; set; }
        /// <summary>
        /// currency_roe_default defaults to 0 when unset; nothing here substitutes another value
        /// when currencyno is null.
        /// </summary>
        public decimal currency_roe_default { get; set; }
        public string? internal_note { get; set; }
        /// <summary>
        /// signature_image keeps the array reference assigned to it, so the bytes are shared with
        /// the caller rather than held apart.
        /// </summary>
        public byte[]? signature_image { get; set; }
        public string? signature_data { get; set; }
        public DateTime? created_datetime { get; set; }
        public bool is_partial_invoiced { get; set; }
        /// <summary>
        /// The allow_ flags and creditlimit_bypass_approved are plain bools that this class carries
        /// but never acts on.
        /// </summary>
        public bool allow_abovemaxdiscount { get; set; }
        public bool allow_belowcost { get; set; }
        public bool allow_belowminstgroupmarkup { get; set; }
        public bool creditlimit_bypass_approved { get; set; }
        public bool allow_negativestock { get; set; }
        public Int64? customer_billing_addressno { get; set; }
        public Int64? customer_delivery_addressno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
