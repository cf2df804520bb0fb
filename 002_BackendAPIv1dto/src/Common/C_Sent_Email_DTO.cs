/*
 * Holds one sent email record: a subject, recipient address text, a send time and the stored
 * message as a byte array.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Sent_Email_DTO : DTOBase
    {
        public long sentemailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string subject { get; set; }
        public string to_adr { get; set; }
        public DateTime? sent { get; set; }
        /// <summary>
        /// Null on a new instance; nothing here says how the bytes are encoded.
        /// </summary>
        public byte[] storage { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
