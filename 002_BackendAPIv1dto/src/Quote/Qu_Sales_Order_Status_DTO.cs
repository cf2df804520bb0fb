/*
 * Keeps one lookup row, salesorderstatusno, a nullable description and a can_complete flag that
 * defaults to false, as auto-properties on a DTOBase subclass.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
#nullable enable
    public class Qu_Sales_Order_Status_DTO : DTOBase
    {
        public long salesorderstatusno { get; set; }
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
