/*
 * Holds one leave entry for an employee: a date range, earned and taken amounts, days, and edit
 * fields. It is plain settable properties with no calculation between them.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Leave_DTO : DTOBase
    {
        public long leaveno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public int branchno { get; set; }
        public DateTime? editdate { get; set; }
        public long? empno { get; set; }
        /// <summary>
        /// leaveearned, leavetaken and days are decimals, so fractional values such as 0.5 fit. An
        /// unset value reads 0m.
        /// </summary>
        public decimal leaveearned { get; set; }
        /// <summary>
        /// leavefrom and leaveto are each nullable, so either end of the range may be missing.
        /// </summary>
        public DateTime? leavefrom { get; set; }
        public decimal leavetaken { get; set; }
        public DateTime? leaveto { get; set; }
        public string? nota { get; set; }
        public int serverno { get; set; }
        /// <summary>
        /// The editor is recorded as long? usereditno here, while some sibling records use int
        /// useredit.
        /// </summary>
        public long? usereditno { get; set; }
        public decimal days { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
