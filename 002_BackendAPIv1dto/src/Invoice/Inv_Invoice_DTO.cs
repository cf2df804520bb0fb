/*
 * Holds the header of an invoice as settable DTOBase properties with no logic. These cover tender
 * amounts, change and rounding, customer details stored as text beside custno, discounts, totals,
 * deposit and loyalty figures, payment state, signature and currency. Links to quotes, sales
 * orders, job cards, projects and warehouses are nullable Int64 numbers. Detail lines, images,
 * stock collections, gift voucher transactions and credit notes refer back to it through
 * properties named invoiceno.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Invoice_DTO : DTOBase
    {
        public Int64 invoiceno { get; set; }
        /// <summary>
        /// Every other Inv_ DTO carries the same server_idno, server_pk and four c_ fields with the
        /// same types.
        /// </summary>
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public decimal amount_cash { get; set; }
        public decimal amount_cheque { get; set; }
        public decimal amount_creditcard { get; set; }
        public decimal amount_debitcard { get; set; }
        public decimal amount_directbank { get; set; }
        public decimal amount_onaccount { get; set; }
        /// <summary>
        /// amount_tendered and change sit beside the per-tender amounts as independent decimals;
        /// this class does not compute change from them.
        /// </summary>
        public decimal amount_tendered { get; set; }
        public decimal amount_voucher { get; set; }
        public decimal amount_other { get; set; }
        public decimal amount_3rdparty_finance { get; set; }
        public Nullable<Int64> auditno { get; set; }
        public string bankbranchno { get; set; }
        public Nullable<Int64> branchno { get; set; }
        public decimal change { get; set; }
        public string chequeno { get; set; }
        public Nullable<Int64> custno { get; set; }
        public string customer_address { get; set; }
        public string customer_name { get; set; }
        public string customer_vatno { get; set; }
        public string customer_email { get; set; }
        public decimal discount_amount { get; set; }
        public decimal discount_percent { get; set; }
        /// <summary>
        /// due and due_vat are separate decimals from totalinc and deposit_paid; any relation
        /// between them is kept by whatever fills the object, not here.
        /// </summary>
        public decimal due { get; set; }
        public Nullable<DateTime> editdate { get; set; }
        public decimal invoiceamt { get; set; }
        public Nullable<DateTime> invoicedate { get; set; }
        public string invoicetype { get; set; }
        public Nullable<Int64> jobcardno { get; set; }
        public string memo { get; set; }
        public string note { get; set; }
        public string orderno { get; set; }
        public string reference { get; set; }
        public Nullable<Int64> repno { get; set; }
        public Nullable<Int64> rep2no { get; set; }
        public decimal rounding { get; set; }
        /// <summary>
        /// serverno is an int and server_idno is Int32, which are the same CLR type, so values copy
        /// between them without a cast.
        /// </summary>
        public int serverno { get; set; }
        public decimal taxtotal { get; set; }
        public Nullable<Int64> tillno { get; set; }
        public decimal totalex { get; set; }
        public decimal totalinc { get; set; }
        public Nullable<DateTime> transactiondate { get; set; }
        public Nullable<Int64> usereditno { get; set; }
        public string voucher_no { get; set; }
        public decimal deposit_paid { get; set; }
        public bool is_amount_not_on_account_depost { get; set; }
        public decimal deposit_on_invoice { get; set; }
        public Nullable<Int64> recurinvoiceno { get; set; }
        public decimal amount_loyalty_points { get; set; }
        public decimal amount_loyalty_currency { get; set; }
        public Nullable<Int64> quoteno { get; set; }
        public Nullable<Int64> salesorderno { get; set; }
        public string customer_delivery_address { get; set; }
        public string customer_code { get; set; }
        public decimal due_vat { get; set; }
        public decimal total_discount_line { get; set; }
        public decimal total_discount_amt { get; set; }
        public decimal total_discount_perc { get; set; }
        public Nullable<DateTime> due_date { get; set; }
        public Nullable<DateTime> pay_date { get; set; }
        /// <summary>
        /// is_paid is a bool separate from pay_date, so a true flag with a null date, or a false
        /// flag with a date, can both be represented.
        /// </summary>
        public bool is_paid { get; set; }
        public Nullable<DateTime> sent_email_date { get; set; }
        public Nullable<Int64> directbank_bankglaccno { get; set; }
        public Nullable<Int64> taxsystemno { get; set; }
        public bool use_freehand_detail { get; set; }
        public string freehand_detail_description { get; set; }
        public Nullable<Int64> sending_warehouseno { get; set; }
        public Nullable<Int64> projectno { get; set; }
        public int copycount { get; set; }
        /// <summary>
        /// signature_image is an array; the auto-property returns the same reference it was given,
        /// so changing bytes through it changes the stored image. It is null until set.
        /// </summary>
        public byte[] signature_image { get; set; }
        public string signature_data { get; set; }
        public Nullable<Int64> currencyno { get; set; }
        public decimal currency_roe_default { get; set; }
        public Nullable<Int64> inv_3rdparty_financeno { get; set; }
        public bool is_stock_collected { get; set; }
        public Nullable<Int64> paidbyno { get; set; }
        public string customer_delivery_trackingno { get; set; }
        public string unique_id { get; set; }
        public string customer_number { get; set; }
        public Nullable<Int64> customer_billing_addressno { get; set; }
        public Nullable<Int64> customer_delivery_addressno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
