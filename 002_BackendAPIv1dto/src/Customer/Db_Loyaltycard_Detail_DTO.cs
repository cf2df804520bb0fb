/*
 * Holds one loyalty-card detail entry that pairs an invoice amount with a points value, as plain
 * auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Loyaltycard_Detail_DTO : DTOBase
    {
        public long loyaltycard_detailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public System.Nullable<long> customerno { get; set; }
        public System.Nullable<System.DateTime> datum { get; set; }
        public System.Nullable<long> invoiceno { get; set; }
        public decimal invoice_amount { get; set; }
        /// <summary>
        /// points and invoice_amount are independent decimals, and no code here derives points from
        /// the amount, so callers must keep them consistent.
        /// </summary>
        public decimal points { get; set; }
        public System.Nullable<long> auditno { get; set; }
        public System.Nullable<long> repno { get; set; }
        public System.Nullable<long> edit_userno { get; set; }
        public System.Nullable<System.DateTime> edit_date { get; set; }
        /// <summary>
        /// invoiceno and creditnoteno are both nullable, and nothing here stops both of them, or
        /// neither, from being set.
        /// </summary>
        public System.Nullable<long> creditnoteno { get; set; }
        public string nota { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
