/*
 * Pairs a quote with an image through two nullable long fields, quoteno and docimgno, plus the
 * shared server and c_ fields; it has no logic.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
    public class Quote_Image_DTO : DTOBase
    {
        public long quoteimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? quoteno { get; set; }
        public long? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
