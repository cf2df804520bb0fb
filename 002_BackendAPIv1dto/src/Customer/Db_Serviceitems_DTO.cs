/*
 * Holds one service item record as plain auto-properties on a DTOBase subclass. The record covers
 * identification strings, purchase and service history, numbered custom fields and cost totals. No
 * member computes or validates anything, so a value such as total_profit is only what the caller
 * stored.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Serviceitems_DTO : DTOBase
    {
        public long serviceitemno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// aktief is a plain bool, so a new instance reads as inactive until a caller sets it to
        /// true.
        /// </summary>
        public bool aktief { get; set; }
        public System.Nullable<long> branchno { get; set; }
        public System.Nullable<long> custno { get; set; }
        /// <summary>
        /// datebought and buydate are two separate nullable dates, and nothing here keeps them
        /// equal.
        /// </summary>
        public System.Nullable<System.DateTime> datebought { get; set; }
        public string description { get; set; }
        public System.Nullable<System.DateTime> editdate { get; set; }
        /// <summary>
        /// engineno is free text in this class, not a key.
        /// </summary>
        public string engineno { get; set; }
        public decimal fixedcharge { get; set; }
        public string itemcode { get; set; }
        public System.Nullable<long> locationno { get; set; }
        public string make { get; set; }
        public string memo { get; set; }
        public string model { get; set; }
        public System.Nullable<System.DateTime> nextservicedate { get; set; }
        public string nota { get; set; }
        public string regno { get; set; }
        public string serieno { get; set; }
        public string servicemonth { get; set; }
        /// <summary>
        /// useredit is a plain int, unlike the nullable long user fields in the other DTOs here, so
        /// it reads 0 when unset.
        /// </summary>
        public int useredit { get; set; }
        public string vinno { get; set; }
        public decimal weight { get; set; }
        public System.Nullable<System.DateTime> buydate { get; set; }
        public string wherebought { get; set; }
        public decimal buyprice { get; set; }
        public decimal warranty { get; set; }
        public System.Nullable<long> conditionno { get; set; }
        public System.Nullable<System.DateTime> last_service_date { get; set; }
        /// <summary>
        /// last_service_reading and next_service_reading are stored values, and nothing here
        /// computes the next reading from the last one.
        /// </summary>
        public decimal last_service_reading { get; set; }
        public decimal next_service_reading { get; set; }
        public System.Nullable<long> internaljob_accountno { get; set; }
        public System.Nullable<System.DateTime> date_end { get; set; }
        public System.Nullable<System.DateTime> license_expiry_date { get; set; }
        /// <summary>
        /// The numbered custom fields have no fixed meaning in this class: the bools default to
        /// false, the numbers to 0, and the dates and strings to null.
        /// </summary>
        public bool custom_bool_1 { get; set; }
        public bool custom_bool_2 { get; set; }
        public bool custom_bool_3 { get; set; }
        public bool custom_bool_4 { get; set; }
        public System.Nullable<System.DateTime> custom_date_1 { get; set; }
        public System.Nullable<System.DateTime> custom_date_2 { get; set; }
        public System.Nullable<System.DateTime> custom_date_3 { get; set; }
        public decimal custom_num_1 { get; set; }
        public decimal custom_num_2 { get; set; }
        public decimal custom_num_3 { get; set; }
        public string custom_str_1 { get; set; }
        public string custom_str_2 { get; set; }
        public string custom_str_3 { get; set; }
        public System.Nullable<long> stockno { get; set; }
        public bool internaljob_increase_stockvalue { get; set; }
        public decimal sell_price { get; set; }
        public decimal workshop_cost { get; set; }
        /// <summary>
        /// total_cost, total_profit, sell_price and workshop_cost are independent decimals, so a
        /// caller that changes sell_price must also update total_profit itself.
        /// </summary>
        public decimal total_cost { get; set; }
        public decimal total_profit { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
