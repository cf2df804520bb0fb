/*
 * Holds one customer master record as plain auto-properties on a DTOBase subclass. The record
 * covers account and credit settings, contact and identity strings, lookup keys, scan flags,
 * loyalty-card data, custom fields and pricing options. Every member is a bare get/set property,
 * so nothing is computed, cross-checked or given a default beyond the language defaults.
 * server_idno, server_pk and the trailing c_ fields have the same names and types in each of these
 * DTO classes.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbmaster_DTO : DTOBase
    {
        /// <summary>
        /// Other classes here carry a custno field as a nullable long, and Dbsatisfaction_DTO
        /// carries it as an int, so copying a value between them needs a null check or a cast.
        /// </summary>
        public long custno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// aktief, is_suspended and has_account are independent bools that are all false on a new
        /// instance, and nothing here rules out any combination of them.
        /// </summary>
        public bool aktief { get; set; }
        public bool is_suspended { get; set; }
        public bool has_account { get; set; }
        public System.Nullable<long> areano { get; set; }
        public System.Nullable<long> branchno { get; set; }
        /// <summary>
        /// budget, creditlimit, interest and discountrate are non-nullable decimals, so 0 cannot be
        /// told apart from an unset value, and none of them is range-checked.
        /// </summary>
        public decimal budget { get; set; }
        public bool cashclient { get; set; }
        public System.Nullable<long> clerkno_empno { get; set; }
        public System.Nullable<long> clientofcompanyno { get; set; }
        public string companyno { get; set; }
        public decimal creditlimit { get; set; }
        public System.Nullable<long> currencyno { get; set; }
        public System.Nullable<System.DateTime> dateaccopen { get; set; }
        public System.Nullable<System.DateTime> datelastbuy { get; set; }
        public System.Nullable<System.DateTime> datelastpayment { get; set; }
        public System.Nullable<System.DateTime> datelastvisit { get; set; }
        public string dbcode { get; set; }
        /// <summary>
        /// discountno, forecastno and pricelevel are plain ints, not nullable longs like most
        /// lookup keys in this class, so an unset value reads as 0.
        /// </summary>
        public int discountno { get; set; }
        public decimal discountrate { get; set; }
        public string fax { get; set; }
        public string firstname { get; set; }
        public int forecastno { get; set; }
        public System.Nullable<long> freightmethodsno { get; set; }
        public System.Nullable<long> groupdifno { get; set; }
        public System.Nullable<long> groupno { get; set; }
        public System.Nullable<long> groupsizeno { get; set; }
        public string initial { get; set; }
        public System.Nullable<long> interactionno { get; set; }
        public decimal interest { get; set; }
        public bool isautoreconcile { get; set; }
        public System.Nullable<long> jobfunctionno { get; set; }
        public System.Nullable<long> languageno { get; set; }
        public bool leader { get; set; }
        public System.Nullable<long> leadratingno { get; set; }
        public System.Nullable<long> leadsourceno { get; set; }
        public System.Nullable<long> leadstatusno { get; set; }
        public string memo { get; set; }
        public string name { get; set; }
        public string nameregistered { get; set; }
        public bool openitem { get; set; }
        public System.Nullable<long> paidbyno { get; set; }
        /// <summary>
        /// password_ keeps its trailing underscore, so name-based mapping must use it exactly as
        /// spelled.
        /// </summary>
        public string password_ { get; set; }
        public string passwordemailstatement { get; set; }
        public System.Nullable<long> paymenttermsno { get; set; }
        public System.Nullable<long> pipelineno { get; set; }
        public int pricelevel { get; set; }
        public bool rdcheque { get; set; }
        public System.Nullable<long> rep_empno { get; set; }
        public System.Nullable<long> routno_id { get; set; }
        public System.Nullable<long> satisfactionno { get; set; }
        /// <summary>
        /// The scan flags are independent bools, and each is false until a caller sets it.
        /// </summary>
        public bool scancreditapp { get; set; }
        public bool scanguarantee { get; set; }
        public bool scaniddocument { get; set; }
        public bool scanlease { get; set; }
        public bool scanproofaddres { get; set; }
        public bool scanrental { get; set; }
        public bool scansundries { get; set; }
        public bool scansurety { get; set; }
        public int serverno { get; set; }
        public System.Nullable<long> servicecontractno { get; set; }
        /// <summary>
        /// statusno1 and statusno2 are separate nullable longs. Dbstatus1_DTO and Dbstatus2_DTO
        /// have identical shapes, and nothing here checks which of them a value belongs to.
        /// </summary>
        public System.Nullable<long> statusno1 { get; set; }
        public System.Nullable<long> statusno2 { get; set; }
        public string tel { get; set; }
        public string tillnotice { get; set; }
        public System.Nullable<long> titleno { get; set; }
        public string username { get; set; }
        public string vatregistration { get; set; }
        public bool workshopclient { get; set; }
        public bool has_dtorder { get; set; }
        public bool scandtorder { get; set; }
        /// <summary>
        /// edit_userno and edit_date are set independently, and nothing here stamps the date when
        /// another field changes.
        /// </summary>
        public System.Nullable<long> edit_userno { get; set; }
        public System.Nullable<System.DateTime> edit_date { get; set; }
        public string identitynumber { get; set; }
        /// <summary>
        /// custom_int_1 to custom_int_4 default to 0, the custom dates and strings default to null,
        /// and the custom bools default to false, and the class gives none of them a meaning.
        /// </summary>
        public int custom_int_1 { get; set; }
        public int custom_int_2 { get; set; }
        public int custom_int_3 { get; set; }
        public int custom_int_4 { get; set; }
        public System.Nullable<System.DateTime> custom_date_1 { get; set; }
        public System.Nullable<System.DateTime> custom_date_2 { get; set; }
        public System.Nullable<System.DateTime> custom_date_3 { get; set; }
        public System.Nullable<System.DateTime> custom_date_4 { get; set; }
        public string loyaltycard_number { get; set; }
        public System.Nullable<long> loyaltycard_typeno { get; set; }
        /// <summary>
        /// loyaltycard_points is a stored decimal, and no code here totals or recalculates it.
        /// </summary>
        public decimal loyaltycard_points { get; set; }
        public bool has_image_loyaltycard_holder { get; set; }
        public bool has_image_loyaltycard_signiture { get; set; }
        public string custom_str_1 { get; set; }
        public string custom_str_2 { get; set; }
        public string custom_str_3 { get; set; }
        public string custom_str_4 { get; set; }
        public bool custom_bool_1 { get; set; }
        public bool custom_bool_2 { get; set; }
        public bool custom_bool_3 { get; set; }
        public bool custom_bool_4 { get; set; }
        public string webaddress { get; set; }
        public System.Nullable<System.DateTime> loyaltycard_expiry { get; set; }
        public System.Nullable<System.DateTime> statement_sent_date { get; set; }
        public System.Nullable<long> taxsystemno { get; set; }
        public string webshop_customer_id { get; set; }
        public System.Nullable<System.DateTime> webshop_updated { get; set; }
        public decimal automatic_line_discount { get; set; }
        public System.Nullable<long> dealerno { get; set; }
        /// <summary>
        /// This class does not keep loyaltycard_welcome_sent and loyaltycard_welcome_sent_date in
        /// step, so a caller that sets one should also set the other.
        /// </summary>
        public bool loyaltycard_welcome_sent { get; set; }
        public System.Nullable<System.DateTime> loyaltycard_welcome_sent_date { get; set; }
        public bool brisavex_enable { get; set; }
        public string brisavex_apikey { get; set; }
        public int brisavex_pricelist { get; set; }
        public int brisavex_pricelevel { get; set; }
        public System.Nullable<long> defaultwarehouseno { get; set; }
        public System.Nullable<long> salestaxoverrideno { get; set; }
        public bool order_required { get; set; }
        /// <summary>
        /// birthday_day and birthday_month are plain ints that read 0 when unset and have no range
        /// check, so a day of 31 with a month of 2 is accepted.
        /// </summary>
        public int birthday_day { get; set; }
        public int birthday_month { get; set; }
        public bool email_invoice_automatically { get; set; }
        public bool email_receipt_automatically { get; set; }
        /// <summary>
        /// allocation_type and pricing_type are free strings that are not limited to any set of
        /// values here, and pricing_markup is a decimal stored as given.
        /// </summary>
        public string allocation_type { get; set; }
        public string pricing_type { get; set; }
        public decimal pricing_markup { get; set; }
        /// <summary>
        /// pricecontractno has the same long type as the Db_Price_Contract_DTO key, but nothing
        /// here checks that a matching contract exists.
        /// </summary>
        public System.Nullable<long> pricecontractno { get; set; }
        public string verification_password { get; set; }
        public System.Nullable<long> webgroupno { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        /// <summary>
        /// c_version is a nullable long and c_hash is a string, and this class neither increments
        /// the version nor computes the hash.
        /// </summary>
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
