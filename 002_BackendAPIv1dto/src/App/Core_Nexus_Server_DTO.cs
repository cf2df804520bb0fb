/*
 * Holds one server record: an int globalserverno, a nickname, a prefix, an optional
 * consensus_point time and an is_suspended flag, plus nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Nexus_Server_DTO : DTOBase
    {
        public long serverno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public int globalserverno { get; set; }
        public string nickname { get; set; }
        public DateTime? consensus_point { get; set; }
        public string prefix { get; set; }
        /// <summary>
        /// A plain bool, so a new instance starts as not suspended (false).
        /// </summary>
        public bool is_suspended { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
