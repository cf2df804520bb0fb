/*
 * Carries a designation record whose only descriptive value is the designation string, alongside
 * its number, server pair and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Designation_DTO : DTOBase
    {
        public Int64 designationno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String designation { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
