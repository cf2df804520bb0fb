/*
 * Holds one occupational category entry with a points value and edit fields, as plain properties.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Occupationalcat_DTO : DTOBase
    {
        public long occupationalno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// branchno, serverno and useredit are non-nullable ints, so each reads 0 when unset.
        /// </summary>
        public int branchno { get; set; }
        public string? category { get; set; }
        public DateTime? editdate { get; set; }
        public string? nota { get; set; }
        /// <summary>
        /// points is a decimal, so fractional values fit. No range is enforced here.
        /// </summary>
        public decimal points { get; set; }
        public int serverno { get; set; }
        public int useredit { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
