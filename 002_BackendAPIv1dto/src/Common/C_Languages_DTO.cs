/*
 * Holds one language row: a culture code and a culture name as strings, with the server pair and
 * nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Languages_DTO : DTOBase
    {
        public long languageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Free text; nothing here checks it against known culture codes.
        /// </summary>
        public string culturecode { get; set; }
        public string culturename { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
