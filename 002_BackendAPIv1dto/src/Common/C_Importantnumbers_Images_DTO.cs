/*
 * Links one important-number record to one document image through two nullable long keys, with the
 * server pair and c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Importantnumbers_Images_DTO : DTOBase
    {
        public long importantnumberimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Either key may be null, so a half-filled link can be held.
        /// </summary>
        public long? importantnumberno { get; set; }
        public long? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
