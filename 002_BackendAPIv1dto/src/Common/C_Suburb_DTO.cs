/*
 * Holds one suburb with an optional townno link and two postal code strings, zipbox and zipstreet.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Suburb_DTO : DTOBase
    {
        public long suburbno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string suburb { get; set; }
        /// <summary>
        /// The same long type as the townno key in C_Town_DTO; null when unset.
        /// </summary>
        public long? townno { get; set; }
        public string zipbox { get; set; }
        public string zipstreet { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
