/*
 * Holds one record of items issued to an employee, with issue and return dates, as plain
 * properties.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Itemsissued_DTO : DTOBase
    {
        public long empitemissuedno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// branchno, serverno and useredit are non-nullable ints, so each reads 0 when unset.
        /// </summary>
        public int branchno { get; set; }
        public DateTime? dateissued { get; set; }
        public DateTime? editdate { get; set; }
        /// <summary>
        /// empno is long? here, unlike the int empno in Emp_Accidents_DTO.
        /// </summary>
        public long? empno { get; set; }
        public string? items { get; set; }
        public string? nota { get; set; }
        /// <summary>
        /// returndate is nullable, so a row can carry an issue date with no return date.
        /// </summary>
        public DateTime? returndate { get; set; }
        public int serverno { get; set; }
        /// <summary>
        /// stockno is a string, not a numeric key.
        /// </summary>
        public string? stockno { get; set; }
        public int useredit { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
