/*
 * Carries a freight method record with a description and a nota text, both unchecked strings that
 * stay null until set.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Freightmethods_DTO : DTOBase
    {
        public Int64 freightmethodsno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String description { get; set; }
        public String nota { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
