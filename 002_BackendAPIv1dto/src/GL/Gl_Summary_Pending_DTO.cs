using System;

namespace Backend.API.v1.dto.GL
{
    /// <summary>
    /// Holds only a long key and a nullable gldate. It has none of the server or c_ fields its
    /// siblings carry.
    /// </summary>
    public class Gl_Summary_Pending_DTO : DTOBase
    {
        public long glsummarypending_no { get; set; }
        public DateTime? gldate { get; set; }
    }
}
