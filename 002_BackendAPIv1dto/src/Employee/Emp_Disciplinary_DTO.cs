/*
 * Holds one disciplinary action entry as plain properties. It has the same shape as the deduction
 * code record, with disciplinaryaction in place of deductioncode.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Disciplinary_DTO : DTOBase
    {
        public long disciplinaryno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Null and an empty string are distinct states for disciplinaryaction and nota.
        /// </summary>
        public string? disciplinaryaction { get; set; }
        public string? nota { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
