/*
 * Holds one link main row with a name, a tag and a settings_json string, plus the server pair and
 * nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Link_Main_DTO : DTOBase
    {
        public long linkmainno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string name { get; set; }
        public string tag { get; set; }
        /// <summary>
        /// Kept as raw text; nothing here parses or validates the JSON.
        /// </summary>
        public string settings_json { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
