/*
 * Holds one extra permission keyed by the string extrakey, with a granted flag and an optional
 * secaccessno link to an access row.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Security_Access_Extra_DTO : DTOBase
    {
        public long secextrano { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? secaccessno { get; set; }
        public string extrakey { get; set; }
        /// <summary>
        /// A plain bool, so a new instance reads as not granted.
        /// </summary>
        public bool granted { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
