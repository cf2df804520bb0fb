/*
 * Holds one status row keyed by statusno, the same name as Quote_DTO's nullable statusno field,
 * with two free-text fields and the shared tracking fields.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
    public class Quotestatus_DTO : DTOBase
    {
        public long statusno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string nota { get; set; }
        public string statusdescription { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
