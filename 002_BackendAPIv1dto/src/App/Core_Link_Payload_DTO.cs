/*
 * Holds the sent and received payload strings for one record, with an optional assocno of the same
 * long type as the key in Core_Link_Assoc_DTO.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Link_Payload_DTO : DTOBase
    {
        public long payloadno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Null when the payload is not tied to an association.
        /// </summary>
        public long? assocno { get; set; }
        public string payload_sent { get; set; }
        public string payload_received { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
