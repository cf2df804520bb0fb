/*
 * Holds one pay method entry: key, server pair, nota, paymethod text and the c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Paymethod_DTO : DTOBase
    {
        public long paymethodno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string? nota { get; set; }
        /// <summary>
        /// paymethod and nota are nullable strings.
        /// </summary>
        public string? paymethod { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
