/*
 * Holds one named text template with a tag, a subject line and the template body as a string.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Text_Template_DTO : DTOBase
    {
        public long texttemplateno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string name { get; set; }
        public string tag { get; set; }
        /// <summary>
        /// Raw text; nothing here fills in or checks any placeholders.
        /// </summary>
        public string template { get; set; }
        public string subject { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
