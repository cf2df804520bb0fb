/*
 * Holds one security group: a description and an is_allow_by_default flag, with its long key, the
 * server pair and nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Security_Group_DTO : DTOBase
    {
        public long secgroupno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        /// <summary>
        /// Defaults to false on a new instance.
        /// </summary>
        public bool is_allow_by_default { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
