/*
 * Holds one accident type entry: a long key, the server_idno and server_pk pair, a nullable
 * description, and the nullable c_ fields. It adds nothing to DTOBase beyond these properties.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Accidenttypes_DTO : DTOBase
    {
        public long accidenttypesno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string? description { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
