/*
 * Carries one audit trail entry as settable properties with no logic of its own.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Audit_Trail_DTO : DTOBase
    {
        public Int64 auditno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        /// <summary>
        /// description and status are free strings, and nothing here limits status to a fixed set
        /// of values.
        /// </summary>
        public String description { get; set; }
        public String status { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
