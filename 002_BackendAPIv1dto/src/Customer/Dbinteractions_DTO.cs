/*
 * Has the same layout as the other description-only carriers and is keyed by interactionno; every
 * property is public get/set, so any caller can overwrite the key.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbinteractions_DTO : DTOBase
    {
        public long interactionno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string description { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
