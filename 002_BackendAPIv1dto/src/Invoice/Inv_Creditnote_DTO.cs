/*
 * Holds the header of a credit note as settable DTOBase properties: refund amounts split by
 * tender, customer details copied as text, totals, discounts, currency, and links to other records
 * by nullable Int64 numbers. The class only stores values; no total is computed from its parts or
 * checked against them here.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Creditnote_DTO : DTOBase
    {
        public Int64 creditnoteno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        /// <summary>
        /// Decimal keeps these amounts exact in base 10, so 0.10 plus 0.20 equals 0.30 exactly,
        /// which double would not; unset amounts read as 0.
        /// </summary>
        public decimal amount_cash { get; set; }
        public decimal amount_cheque { get; set; }
        public decimal amount_onaccount { get; set; }
        public decimal amount_creditcard { get; set; }
        public decimal amount_debitcard { get; set; }
        public decimal amount_directbank { get; set; }
        public decimal amount_other { get; set; }
        public Nullable<Int64> auditno { get; set; }
        public Nullable<Int64> branchno { get; set; }
        public string chequeno { get; set; }
        public Nullable<DateTime> creditnotedate { get; set; }
        public string creditnotetype { get; set; }
        public Nullable<Int64> custno { get; set; }
        /// <summary>
        /// customer_name, customer_address and customer_vatno are strings held beside custno, so
        /// they carry their own text independently and can be set even when custno is null.
        /// </summary>
        public string customer_address { get; set; }
        public string customer_name { get; set; }
        public string customer_vatno { get; set; }
        public decimal due { get; set; }
        public Nullable<DateTime> edit_date { get; set; }
        public Nullable<Int64> edit_userno { get; set; }
        public Nullable<Int64> empno { get; set; }
        /// <summary>
        /// invoiceno is nullable, so a credit note can be carried without a linked invoice;
        /// Inv_Invoice_DTO uses the same name for its Int64 key.
        /// </summary>
        public Nullable<Int64> invoiceno { get; set; }
        public string note { get; set; }
        public decimal rounding { get; set; }
        public decimal taxtotal { get; set; }
        public Nullable<Int64> tillno { get; set; }
        public decimal totalex { get; set; }
        public decimal totalinc { get; set; }
        public Nullable<DateTime> transactiondate { get; set; }
        public Nullable<Int64> taxsystemno { get; set; }
        public decimal discount_amount { get; set; }
        public decimal discount_percent { get; set; }
        public decimal total_discount_line { get; set; }
        public decimal total_discount_amt { get; set; }
        public decimal total_discount_perc { get; set; }
        public decimal due_vat { get; set; }
        public Nullable<Int64> receiving_warehouseno { get; set; }
        public Nullable<Int64> projectno { get; set; }
        public string reference { get; set; }
        public Nullable<Int64> currencyno { get; set; }
        public decimal currency_roe_default { get; set; }
        public Nullable<DateTime> sent_email_date { get; set; }
        public string unique_id { get; set; }
        public Nullable<Int64> customer_billing_addressno { get; set; }
        public Nullable<Int64> customer_delivery_addressno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
