/*
 * Holds one occupational level entry. It has the same shape as the occupational category record,
 * with occupationallevel in place of category.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Occupationallevel_DTO : DTOBase
    {
        public long levelno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public int branchno { get; set; }
        public DateTime? editdate { get; set; }
        public string? nota { get; set; }
        /// <summary>
        /// occupationallevel is the level's text, and it is nullable.
        /// </summary>
        public string? occupationallevel { get; set; }
        /// <summary>
        /// points reads 0m when unset.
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
