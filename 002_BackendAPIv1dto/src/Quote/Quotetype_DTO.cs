/*
 * Holds one type row keyed by typeno, matching Quote_DTO's nullable typeno by name, with nota,
 * typedescription and the shared server and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
    public class Quotetype_DTO : DTOBase
    {
        public long typeno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string nota { get; set; }
        public string typedescription { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
