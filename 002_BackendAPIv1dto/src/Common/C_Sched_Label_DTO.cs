/*
 * Holds one schedule label: a name and a colour string, with its long key, the server pair and
 * nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Sched_Label_DTO : DTOBase
    {
        public long labelno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string name { get; set; }
        /// <summary>
        /// Kept as text; nothing here parses or checks the colour format.
        /// </summary>
        public string colour { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
