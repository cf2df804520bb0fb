/*
 * Holds one security log entry: a time, the security object and user, an override flag with an
 * authorising user, a document reference, a unique_id string and an optional extra permission
 * link.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Security_Log_DTO : DTOBase
    {
        public long seclogno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public DateTime? datum { get; set; }
        public long? secobno { get; set; }
        public long? userno { get; set; }
        public bool is_override { get; set; }
        /// <summary>
        /// Nullable, and nothing here ties it to is_override.
        /// </summary>
        public long? authorizedbyuserno { get; set; }
        public long? docrefno { get; set; }
        public string unique_id { get; set; }
        public long? secextrano { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
