/*
 * Holds one revenue office entry: name, address, contacts and telephone numbers, all as free-text
 * strings, with its long key, the server pair and nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Revenueoffice_DTO : DTOBase
    {
        public long revenueofficeno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Stored as one string, not split into parts.
        /// </summary>
        public string address { get; set; }
        public string contacts { get; set; }
        public string revenueoffice { get; set; }
        public string telnumbers { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
