/*
 * Carries a bank account type record and adds no behaviour to DTOBase beyond its properties.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Bankaccountype_DTO : DTOBase
    {
        public Int64 banktypeno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String banktypedesc { get; set; }
        /// <summary>
        /// branchno can be null, whereas serverno is a non-nullable Int32 that stays 0 when never
        /// assigned.
        /// </summary>
        public Int64? branchno { get; set; }
        public Int32 serverno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
