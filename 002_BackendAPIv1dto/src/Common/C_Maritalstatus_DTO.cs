/*
 * Holds one marital status label with its long key, the server pair and nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Maritalstatus_DTO : DTOBase
    {
        public long maritalstatusno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string maritalstatus { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        /// <summary>
        /// Nullable long; null means no version is set on this instance.
        /// </summary>
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
