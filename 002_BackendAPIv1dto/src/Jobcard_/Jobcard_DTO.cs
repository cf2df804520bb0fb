/*
 * Holds one job card as a large, flat set of auto-properties on a DTOBase subclass, with no
 * methods, validation or computed members. Totals, payment amounts and discounts are stored
 * independently. Keeping total_exc, total_tax and total_inc, or the amount_ fields and due,
 * consistent is therefore left to whoever fills the object. Int64? members tell "not set" (null)
 * apart from 0, whereas the bool, int and decimal members cannot.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Jobcard_
{
#nullable enable
    public class Jobcard_DTO : DTOBase
    {
        public long jobno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// aktief and the other bool members default to false, so an object built without setting
        /// them reads every flag as false.
        /// </summary>
        public bool aktief { get; set; }
        public decimal amount_cash { get; set; }
        public decimal amountfixed { get; set; }
        public Int64? branchno { get; set; }
        public decimal change { get; set; }
        public Int64? checkbyno { get; set; }
        public bool completed { get; set; }
        public string? contact { get; set; }
        public string? contact_telno { get; set; }
        public string? contact_email { get; set; }
        public decimal counterreading { get; set; }
        public Int64? custno { get; set; }
        public string? customer_address { get; set; }
        public string? customer_vatno { get; set; }
        public string? customer_name { get; set; }
        public Int64? customerserviceitemno { get; set; }
        public DateTime? dateclientfetch { get; set; }
        public DateTime? datecompleted { get; set; }
        public DateTime? datein { get; set; }
        public DateTime? datestart { get; set; }
        public DateTime? editdate { get; set; }
        public Int64? employeeno { get; set; }
        /// <summary>
        /// exported is an int, not a bool, so it can hold values other than 0 and 1; nothing here
        /// limits its range.
        /// </summary>
        public int exported { get; set; }
        public Int64? grvno { get; set; }
        public bool internaljob { get; set; }
        public Int64? invoiceno { get; set; }
        public bool istemplate { get; set; }
        public string? jobcardtype { get; set; }
        public string? memo { get; set; }
        public string? namefetch { get; set; }
        public string? note1 { get; set; }
        public string? note2 { get; set; }
        public string? orderclient { get; set; }
        public Int64? projectno { get; set; }
        public Int64? quoteno { get; set; }
        /// <summary>
        /// serverno and timetableno are non-nullable ints, unlike most numeric references here, so
        /// an unset value reads as 0.
        /// </summary>
        public int serverno { get; set; }
        public bool serviceenquiry { get; set; }
        public Int64? statusno { get; set; }
        public Int64? technicianno { get; set; }
        public DateTime? timepromised { get; set; }
        public int timetableno { get; set; }
        /// <summary>
        /// total_exc, total_tax and total_inc are separate settable decimals; nothing here checks
        /// that exc plus tax equals inc, so for example 100 and 15 with 120 would be accepted as
        /// is.
        /// </summary>
        public decimal total_exc { get; set; }
        public decimal total_inc { get; set; }
        public decimal total_tax { get; set; }
        public Int64? typeno { get; set; }
        public Int64? usereditno { get; set; }
        /// <summary>
        /// Each amount_ field is its own decimal with default 0; the DTO does not sum them or
        /// compare them with due or amount_tendered.
        /// </summary>
        public decimal amount_cheque { get; set; }
        public decimal amount_creditcard { get; set; }
        public decimal amount_debitcard { get; set; }
        public decimal amount_directbank { get; set; }
        public decimal amount_onaccount { get; set; }
        public decimal amount_tendered { get; set; }
        public decimal amount_voucher { get; set; }
        public decimal amount_3rdparty_finance { get; set; }
        public decimal amount_other { get; set; }
        public string? voucher_no { get; set; }
        public string? chequeno { get; set; }
        /// <summary>
        /// discount_amount and discount_percent are both stored, and neither is derived from the
        /// other here, so setting one leaves the other unchanged.
        /// </summary>
        public decimal discount_amount { get; set; }
        public decimal discount_percent { get; set; }
        public decimal due { get; set; }
        public decimal rounding { get; set; }
        public bool cancelled { get; set; }
        public Int64? binno { get; set; }
        public bool is_ready_for_collection { get; set; }
        public Int64? comeback_ofno { get; set; }
        public Int64? directbank_bankglaccno { get; set; }
        public decimal estimated_hours_labour { get; set; }
        public Int64? taxsystemno { get; set; }
        public bool use_freehand_detail { get; set; }
        public string? freehand_detail_description { get; set; }
        public Int64? sending_warehouseno { get; set; }
        public string? custom_str_1 { get; set; }
        public string? custom_str_2 { get; set; }
        public string? custom_str_3 { get; set; }
        public string? custom_str_4 { get; set; }
        public bool custom_bool_1 { get; set; }
        public bool custom_bool_2 { get; set; }
        public Int64? auditno { get; set; }
        public Int64? internal_glaccno { get; set; }
        public string? customer_delivery_address { get; set; }
        public bool is_deposit_paid { get; set; }
        public Int64? inv_3rdparty_financeno { get; set; }
        /// <summary>
        /// signature_image stores the array reference it is given, so changes made to that array
        /// elsewhere are seen through this property.
        /// </summary>
        public byte[]? signature_image { get; set; }
        public string? signature_data { get; set; }
        public bool can_be_fulfilled { get; set; }
        public Int64? paidbyno { get; set; }
        public DateTime? due_date { get; set; }
        public bool allow_belowminstgroupmarkup { get; set; }
        public Int64? customer_billing_addressno { get; set; }
        public Int64? customer_delivery_addressno { get; set; }
        public Int64? rep2no { get; set; }
        /// <summary>
        /// deposit_amount_paid and is_deposit_paid are independent; a nonzero amount does not set
        /// the flag here.
        /// </summary>
        public decimal deposit_amount_paid { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
