/*
 * Holds one nature entry: key, server pair, nature text, nota and the c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Nature_DTO : DTOBase
    {
        public long natureno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// nature and nota are nullable strings, so both may be absent.
        /// </summary>
        public string? nature { get; set; }
        public string? nota { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
