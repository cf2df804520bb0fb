/*
 * Holds one supplier master row deriving from DTOBase: names and codes, bank and VAT details,
 * pricing and discount decimals, credit and statement values, email and remittance options,
 * purchasing settings and the c_ properties. The bool, int and decimal properties start at false
 * or 0, while long? and DateTime? ones start null, so only the nullable properties can show that a
 * value was never set.
 */
using System;

namespace Backend.API.v1.dto.Supplier;

public class Crmaster_DTO : DTOBase
{
    /// <summary>
    /// A non-nullable long, so a new instance starts at 0.
    /// </summary>
    public long creditorno { get; set; } 
    public int server_idno { get; set; } 
    public long server_pk { get; set; } 
    /// <summary>
    /// addressno and contactno are plain int and default to 0, while most other reference numbers
    /// here are long? and default to null.
    /// </summary>
    public int addressno { get; set; } 
    public bool aktief { get; set; } 
    public decimal autodiscount { get; set; } 
    public bool backorder { get; set; } 
    public string bankaccno { get; set; } 
    public long? bankbranchno { get; set; } 
    public long? bankno { get; set; } 
    public long? banktypeno { get; set; } 
    public decimal bdcommission { get; set; } 
    public decimal bdcommission2 { get; set; } 
    public long? branchno { get; set; } 
    public long? businessformno { get; set; } 
    public bool claims { get; set; } 
    /// <summary>
    /// companyno is a string on this class, so it cannot be assigned directly from an int companyno
    /// such as the one on Cr_Journal_DTO.
    /// </summary>
    public string companyno { get; set; } 
    public int contactno { get; set; } 
    public string craccnoatsup { get; set; } 
    public string crcode { get; set; } 
    public decimal creditlimit { get; set; } 
    public long? currencyno { get; set; } 
    /// <summary>
    /// dateaccopen, datelastbought and datestarted are nullable, so null rather than a default date
    /// marks an unknown value.
    /// </summary>
    public DateTime? dateaccopen { get; set; } 
    public DateTime? datelastbought { get; set; } 
    public DateTime? datestarted { get; set; } 
    public decimal deliverytime { get; set; } 
    public decimal discountmatrix { get; set; } 
    public decimal discountonlistprice { get; set; } 
    public decimal discountrate { get; set; } 
    public bool dispute { get; set; } 
    public DateTime? editdate { get; set; } 
    public string email_admin { get; set; } 
    public string email_orders { get; set; } 
    public string emailpassword { get; set; } 
    public bool emailremiitance { get; set; } 
    public string faxno { get; set; } 
    public int groupno { get; set; } 
    public decimal interestrate { get; set; } 
    public string keywords { get; set; } 
    public string nameregistered { get; set; } 
    public string nametrading { get; set; } 
    public string nota { get; set; } 
    public bool openitem { get; set; } 
    public bool pickup { get; set; } 
    public int pricestructure { get; set; } 
    public bool printremittance { get; set; } 
    public int serverno { get; set; } 
    public decimal settlementdiscount { get; set; } 
    public decimal statementbalance { get; set; } 
    public DateTime? statement_date { get; set; } 
    /// <summary>
    /// statusno1 and statusno2 are separate nullable numbers; either can be null independently of
    /// the other.
    /// </summary>
    public long? statusno1 { get; set; } 
    public string telno { get; set; } 
    public int terms { get; set; } 
    public long? usereditno { get; set; } 
    public long? vatno { get; set; } 
    public string vatregistration { get; set; } 
    public string webadress { get; set; } 
    public string note_on_advise_note { get; set; } 
    public string accountant_name { get; set; } 
    public DateTime? statement_date_print { get; set; } 
    /// <summary>
    /// payment_day_target and lead_time_days are int and read as 0 when never set.
    /// </summary>
    public int payment_day_target { get; set; } 
    public int lead_time_days { get; set; } 
    public bool is_vat_registered { get; set; } 
    public bool brisavex_enable { get; set; } 
    public string brisavex_apikey { get; set; } 
    public long? taxsystemno { get; set; } 
    public string allocation_type { get; set; } 
    public bool is_po_approval_required { get; set; } 
    public long? purchaser_employeeno { get; set; } 
    /// <summary>
    /// last_price_increase and next_price_increase are independent nullable dates; nothing here
    /// checks their order.
    /// </summary>
    public DateTime? last_price_increase { get; set; } 
    public DateTime? next_price_increase { get; set; } 
    public string internal_note { get; set; } 
    public decimal min_order_value { get; set; } 
    public string bank_reference { get; set; } 
    public bool grn_update_supplier_listprice { get; set; } 
    public long? statusno2 { get; set; } 
    /// <summary>
    /// Four generic flags with no meaning fixed in this class; all start false.
    /// </summary>
    public bool custom_bool_1 { get; set; } 
    public bool custom_bool_2 { get; set; } 
    public bool custom_bool_3 { get; set; } 
    public bool custom_bool_4 { get; set; } 
    public DateTime? c_modified { get; set; } 
    public DateTime? c_created { get; set; } 
    public long? c_version { get; set; } 
    public string c_hash { get; set; }

}
