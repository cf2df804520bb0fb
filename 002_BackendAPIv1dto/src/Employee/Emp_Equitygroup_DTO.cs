/*
 * Holds one equity group entry as plain properties: key, server pair, description, nota and the c_
 * fields.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Equitygroup_DTO : DTOBase
    {
        public long equitygroupno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// description and nota are both nullable strings and carry no length limit here.
        /// </summary>
        public string? description { get; set; }
        public string? nota { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
