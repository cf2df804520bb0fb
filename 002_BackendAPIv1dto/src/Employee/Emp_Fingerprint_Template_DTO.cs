/*
 * Holds one stored fingerprint template tied to an employee through employeeno, as plain
 * properties with no behaviour.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Fingerprint_Template_DTO : DTOBase
    {
        public long templateno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// employeeno is long?, so a template may exist without a linked employee.
        /// </summary>
        public long? employeeno { get; set; }
        /// <summary>
        /// fingerposition is a non-nullable int, so an unset value reads 0.
        /// </summary>
        public int fingerposition { get; set; }
        public string? template_type { get; set; }
        /// <summary>
        /// template_data is carried as a string, not as a byte array.
        /// </summary>
        public string? template_data { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
