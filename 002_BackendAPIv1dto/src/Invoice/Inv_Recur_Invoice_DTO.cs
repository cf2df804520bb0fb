/*
 * Holds the header of a recurring invoice as settable DTOBase properties. These cover customer,
 * branch and project links, totals and discounts, and a schedule of begin, end, next and last
 * dates with an interval and its type. Escalation, renewal and commission settings are held too.
 * Inv_Invoice_DTO and Inv_Recur_Invoice_Detail_DTO both have a nullable recurinvoiceno matching
 * this Int64 key.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Recur_Invoice_DTO : DTOBase
    {
        public Int64 recurinvoiceno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> branchno { get; set; }
        public Nullable<Int64> custno { get; set; }
        public decimal discount_amount { get; set; }
        public decimal discount_percent { get; set; }
        public decimal invoiceamt { get; set; }
        public string memo { get; set; }
        public string note { get; set; }
        public string orderno { get; set; }
        public Nullable<Int64> repno { get; set; }
        public decimal taxtotal { get; set; }
        public decimal totalex { get; set; }
        public decimal totalinc { get; set; }
        public Nullable<Int64> usereditno { get; set; }
        public Nullable<DateTime> editdate { get; set; }
        /// <summary>
        /// All schedule dates are nullable and independent; this class neither orders begin_date,
        /// next_date and end_date nor advances next_date by interval.
        /// </summary>
        public Nullable<DateTime> begin_date { get; set; }
        public Nullable<DateTime> end_date { get; set; }
        public Nullable<DateTime> last_processed { get; set; }
        public Nullable<DateTime> next_date { get; set; }
        /// <summary>
        /// interval and escalation_interval are ints defaulting to 0, and intervaltype is a
        /// separate string, so this class does not fix the unit of interval.
        /// </summary>
        public int interval { get; set; }
        public bool is_auto_escalation { get; set; }
        public Nullable<DateTime> escalation_date { get; set; }
        public int escalation_interval { get; set; }
        public decimal escalation_percentage { get; set; }
        public Nullable<DateTime> renewal_date { get; set; }
        public bool is_contract_paid { get; set; }
        public Nullable<Int64> projectno { get; set; }
        public Nullable<Int64> taxsystemno { get; set; }
        public string intervaltype { get; set; }
        public Nullable<DateTime> last_invoice_date { get; set; }
        public Nullable<Int64> last_invoiceno { get; set; }
        public Nullable<Int64> commission_customerno { get; set; }
        public decimal commission_amount { get; set; }
        public Nullable<Int64> commission_glaccountno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
