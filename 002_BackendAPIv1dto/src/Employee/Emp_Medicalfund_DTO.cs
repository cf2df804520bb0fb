/*
 * Holds one medical fund entry with contact text, phone numbers and a percentage, as plain
 * properties.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Medicalfund_DTO : DTOBase
    {
        public long medicalfundno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// contacts and telnumbers are each a single nullable string, not a collection.
        /// </summary>
        public string? contacts { get; set; }
        public string? medicalfund { get; set; }
        public string? nota { get; set; }
        /// <summary>
        /// percentage is a non-nullable decimal that reads 0m when unset. No range is enforced
        /// here.
        /// </summary>
        public decimal percentage { get; set; }
        public string? telnumbers { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
