using System;

namespace Backend.API.v1.dto.GL
{
    /// <summary>
    /// Holds one deferred VAT entry: a key, the server pair, a nullable auditno reference, a note
    /// and the c_ fields.
    /// </summary>
    public class Gl_Vat_Deferred_DTO : DTOBase
    {
        public long vatdeferno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? auditno { get; set; }
        /// <summary>
        /// This record names its free text note rather than nota.
        /// </summary>
        public string? note { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
