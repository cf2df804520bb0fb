/*
 * Holds one employee accident record as settable properties on top of DTOBase, with no logic of
 * its own. Value-type properties read their defaults until set, and the string and DateTime?
 * properties may be null.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Accidents_DTO : DTOBase
    {
        public long accidentno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public DateTime? accidentdate { get; set; }
        /// <summary>
        /// amount is a non-nullable decimal, so an unset amount reads 0m and cannot be told apart
        /// from a real zero.
        /// </summary>
        public decimal amount { get; set; }
        public int branchno { get; set; }
        public DateTime? editdate { get; set; }
        /// <summary>
        /// empno is a non-nullable int here, whereas several sibling records use long? for it, so
        /// an unset value reads 0 rather than null.
        /// </summary>
        public int empno { get; set; }
        public string? nota { get; set; }
        public string? policeno { get; set; }
        public string? registrationno { get; set; }
        public int serverno { get; set; }
        public int useredit { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
