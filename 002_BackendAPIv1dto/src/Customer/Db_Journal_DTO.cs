/*
 * Holds one journal header record as plain auto-properties on a DTOBase subclass, and no member
 * computes or checks anything.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Journal_DTO : DTOBase
    {
        public long journalno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public System.Nullable<long> auditno { get; set; }
        public System.Nullable<long> branchno { get; set; }
        /// <summary>
        /// completed is a plain bool, so an instance built without setting it reads as false.
        /// </summary>
        public bool completed { get; set; }
        public string description { get; set; }
        public System.Nullable<System.DateTime> editdate { get; set; }
        public System.Nullable<long> edituserno { get; set; }
        public string jtype { get; set; }
        public int serverno { get; set; }
        public System.Nullable<long> projectno { get; set; }
        public System.Nullable<long> currencyno { get; set; }
        /// <summary>
        /// currency_roe_default is a non-nullable decimal that defaults to 0, while currencyno is
        /// nullable, and nothing here ties the two together.
        /// </summary>
        public decimal currency_roe_default { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
