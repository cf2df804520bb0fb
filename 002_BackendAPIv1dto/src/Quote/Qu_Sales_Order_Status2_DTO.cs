/*
 * Carries one lookup row, a key, a nullable description and a can_complete flag defaulting to
 * false, as auto-properties on a DTOBase subclass with no logic.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
#nullable enable
    public class Qu_Sales_Order_Status2_DTO : DTOBase
    {
        public long status2no { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string? description { get; set; }
        public bool can_complete { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
