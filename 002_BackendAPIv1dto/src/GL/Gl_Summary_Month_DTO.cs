/*
 * Holds one general ledger summary row for an account, keyed by year_ and month_, with debit and
 * credit totals, date bounds, and optional branch and project references.
 */
using System;

namespace Backend.API.v1.dto.GL
{
    public class Gl_Summary_Month_DTO : DTOBase
    {
        public long glsummarymonth_no { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? accountno { get; set; }
        /// <summary>
        /// debit and credit are kept as separate non-nullable decimals rather than one signed
        /// balance. Each reads 0m when unset.
        /// </summary>
        public decimal debit { get; set; }
        public decimal credit { get; set; }
        public DateTime? gldate { get; set; }
        /// <summary>
        /// gldate_min and gldate_max are nullable, and nothing here checks them against year_ and
        /// month_.
        /// </summary>
        public DateTime? gldate_min { get; set; }
        public DateTime? gldate_max { get; set; }
        /// <summary>
        /// year_ and month_ are plain ints with no range check, so a month of 0 or 13 is not
        /// rejected here.
        /// </summary>
        public int year_ { get; set; }
        public int month_ { get; set; }
        public DateTime? last_modified { get; set; }
        public long? branchno { get; set; }
        public long? projectno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
