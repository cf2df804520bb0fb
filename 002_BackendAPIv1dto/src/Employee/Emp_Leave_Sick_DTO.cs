/*
 * Holds one sick leave entry: a date range, a decimal day count and edit fields, as plain
 * properties.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Leave_Sick_DTO : DTOBase
    {
        public long sickno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public int branchno { get; set; }
        public DateTime? editdate { get; set; }
        public long? empno { get; set; }
        public string? nota { get; set; }
        public int serverno { get; set; }
        /// <summary>
        /// sickdays is a decimal, so half days fit. Nothing here ties it to the span between
        /// sickfrom and sickto.
        /// </summary>
        public decimal sickdays { get; set; }
        /// <summary>
        /// sickfrom and sickto are nullable and are set independently of each other.
        /// </summary>
        public DateTime? sickfrom { get; set; }
        public DateTime? sickto { get; set; }
        public long? usereditno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
