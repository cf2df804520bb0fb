/*
 * Holds one town: a name, a phone code, two postal code strings, an int districtno and an optional
 * provinceno link.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Town_DTO : DTOBase
    {
        public long townno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// districtno is a non-nullable int while provinceno is a nullable long, so only the
        /// province link can be empty.
        /// </summary>
        public int districtno { get; set; }
        public string phonecode { get; set; }
        public long? provinceno { get; set; }
        public string town { get; set; }
        public string zippo { get; set; }
        public string zipstreet { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
