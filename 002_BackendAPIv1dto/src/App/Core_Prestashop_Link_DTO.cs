/*
 * Pairs a local object name and id with a prestashop_object and prestashop_id for one webshopurl,
 * keeping payload and server_content as raw strings.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Prestashop_Link_DTO : DTOBase
    {
        public long corepslinkno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string webshopurl { get; set; }
        public string local_object { get; set; }
        /// <summary>
        /// local_id is a string here, unlike the nullable long local_id in Core_Link_Assoc_DTO.
        /// </summary>
        public string local_id { get; set; }
        public string prestashop_object { get; set; }
        public string prestashop_id { get; set; }
        public string payload { get; set; }
        public string server_content { get; set; }
        /// <summary>
        /// Optional; null when no site is set.
        /// </summary>
        public long? siteno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
