/*
 * Carries one row with separate debit and credit decimals, an allocations decimal and nullable
 * long references, all as settable auto-properties with no logic. Nothing here enforces that only
 * one of debit or credit is non-zero.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbdetail_DTO : DTOBase
    {
        public long dbdetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string allocated { get; set; }
        public string allocationnote { get; set; }
        public decimal allocations { get; set; }
        public long? auditno { get; set; }
        public string bdreftype { get; set; }
        public long? branchno { get; set; }
        public long? clerkno { get; set; }
        /// <summary>
        /// debit and credit are non-nullable decimals that default to 0m; a balance such as debit
        /// 100.00 minus credit 40.00 giving 60.00 is left to callers.
        /// </summary>
        public decimal credit { get; set; }
        public long? custno { get; set; }
        public DateTime? dbdate { get; set; }
        public decimal debit { get; set; }
        public string description { get; set; }
        public long? docrefno { get; set; }
        public DateTime? editdate { get; set; }
        public long? empno { get; set; }
        /// <summary>
        /// module_ ends in an underscore, so any mapping by property name has to use that exact
        /// spelling.
        /// </summary>
        public string module_ { get; set; }
        public string nota { get; set; }
        public string orderno { get; set; }
        public string reference { get; set; }
        public int serverno { get; set; }
        public long? usereditno { get; set; }
        public int vatno { get; set; }
        public long? projectno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
