/*
 * Holds one entity type row: a name, an optional linkmainno reference, a server_idno and server_pk
 * pair, and nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Link_Entitytype_DTO : DTOBase
    {
        public long entitytypeno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// A nullable long, the same type as the linkmainno key in Core_Link_Main_DTO; null means
        /// no value is set.
        /// </summary>
        public long? linkmainno { get; set; }
        public string name { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
