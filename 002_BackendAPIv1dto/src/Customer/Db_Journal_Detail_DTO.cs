/*
 * Holds one journal detail line, with its debit, credit and VAT amounts, as plain auto-properties
 * on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Journal_Detail_DTO : DTOBase
    {
        public long custjournaldetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// credit and debit are separate non-nullable decimals, and this class neither requires one
        /// of them to be zero nor checks that lines balance.
        /// </summary>
        public decimal credit { get; set; }
        /// <summary>
        /// custjournalno is nullable, so a detail line can exist here with no header value set.
        /// </summary>
        public System.Nullable<long> custjournalno { get; set; }
        public System.Nullable<long> customerno { get; set; }
        public decimal debit { get; set; }
        public string description { get; set; }
        public System.Nullable<long> glaccno { get; set; }
        public string note { get; set; }
        public string reference { get; set; }
        public System.Nullable<System.DateTime> transdate { get; set; }
        public decimal vatamount { get; set; }
        public System.Nullable<long> vattypeno { get; set; }
        public decimal settlement_discount_amt { get; set; }
        public System.Nullable<long> invoiceno { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
