/*
 * Keeps one link row tying nullable salesorderno and docimgno keys together, as auto-properties on
 * a DTOBase subclass with no logic; either key may be null.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
#nullable enable
    public class Qu_Sales_Order_Image_DTO : DTOBase
    {
        public long salesorderimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? salesorderno { get; set; }
        public Int64? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
