/*
 * Holds one province name with an optional countryno link, its long key, the server pair and
 * nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Province_DTO : DTOBase
    {
        public long provinceno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Null when no country is set.
        /// </summary>
        public long? countryno { get; set; }
        public string province { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
