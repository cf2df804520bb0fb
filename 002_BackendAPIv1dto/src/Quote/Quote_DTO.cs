/*
 * Carries one quote record as a flat set of public auto-properties with no logic, derived from
 * DTOBase, so each value is whatever a caller or serializer last assigned. Keys and references are
 * split between non-nullable types, which read as 0 or false when never set, and nullable long?
 * and DateTime? fields, which read as null. Every DTO in this namespace and the Stock namespace
 * has the same server_idno and server_pk pair and ends with the same four c_ fields, so code that
 * handles one class can treat the others alike.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
    public class Quote_DTO : DTOBase
    {
        /// <summary>
        /// quoteno is a non-nullable long, so a quote built without setting it carries 0 rather
        /// than null.
        /// </summary>
        public long quoteno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string quotepaytype { get; set; }
        /// <summary>
        /// Nullable references such as this one may be left null, unlike quotecardtypeno further
        /// down, which is an int and reads 0 when unset.
        /// </summary>
        public long? advertno { get; set; }
        public long? branchno { get; set; }
        public long? checkbyno { get; set; }
        /// <summary>
        /// Nothing ties completed to datecompleted; a quote can be marked completed with a null
        /// date, or dated while completed stays false.
        /// </summary>
        public bool completed { get; set; }
        public string contact { get; set; }
        public long? custno { get; set; }
        public DateTime? dateclose_estimated { get; set; }
        public DateTime? datecompleted { get; set; }
        public DateTime? datefollowup { get; set; }
        public DateTime? datequote { get; set; }
        public DateTime? editdate { get; set; }
        public long? employeeno { get; set; }
        public long? howrequestedno { get; set; }
        public long? howwonno { get; set; }
        public long? invoiceno { get; set; }
        public long? jobno { get; set; }
        public string namefetch { get; set; }
        public string nota { get; set; }
        public string nota2 { get; set; }
        public string orderno { get; set; }
        /// <summary>
        /// probability and quoteamt are decimal, so fractional values keep exact base-10 digits;
        /// the class sets no range on either.
        /// </summary>
        public decimal probability { get; set; }
        public decimal quoteamt { get; set; }
        public int quotecardtypeno { get; set; }
        public long? statusno { get; set; }
        public DateTime? timepromised { get; set; }
        public long? typeno { get; set; }
        public long? edituserno { get; set; }
        public bool is_won { get; set; }
        public bool is_proforma { get; set; }
        public bool is_order { get; set; }
        /// <summary>
        /// No code here keeps total_inc equal to total_exc plus total_tax; whoever fills the object
        /// must keep the three consistent.
        /// </summary>
        public decimal total_inc { get; set; }
        public decimal total_exc { get; set; }
        public decimal total_tax { get; set; }
        public string contact_number { get; set; }
        public string contact_email { get; set; }
        public string customer_address { get; set; }
        public string customer_delivery_address { get; set; }
        public bool is_template { get; set; }
        public string custom_str_1 { get; set; }
        public string custom_str_2 { get; set; }
        public int custom_int_1 { get; set; }
        public int custom_int_2 { get; set; }
        public long? taxsystemno { get; set; }
        public bool use_freehand_detail { get; set; }
        public string freehand_detail_description { get; set; }
        public long? projectno { get; set; }
        public bool is_estimate { get; set; }
        public long? currencyno { get; set; }
        public decimal currency_roe_default { get; set; }
        public bool allow_abovemaxdiscount { get; set; }
        public bool allow_belowcost { get; set; }
        public bool allow_belowminstgroupmarkup { get; set; }
        public long? customer_billing_addressno { get; set; }
        public long? customer_delivery_addressno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
