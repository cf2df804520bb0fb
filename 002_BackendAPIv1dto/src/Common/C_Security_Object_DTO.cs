/*
 * Holds one named security object with two separate flags, is_form and is_object, plus its long
 * key, the server pair and nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Security_Object_DTO : DTOBase
    {
        public long secobno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string name { get; set; }
        /// <summary>
        /// Independent bools; nothing here stops both being true or both false.
        /// </summary>
        public bool is_form { get; set; }
        public bool is_object { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
