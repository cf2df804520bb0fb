/*
 * Holds one customised report keyed by the string rkey, with a description, an owner and the
 * report body as bytes.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Reports_Customized_DTO : DTOBase
    {
        /// <summary>
        /// The key is a string, and this class has no server_idno or server_pk pair.
        /// </summary>
        public string rkey { get; set; }
        public string description { get; set; }
        public string owner { get; set; }
        public byte[] report { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
