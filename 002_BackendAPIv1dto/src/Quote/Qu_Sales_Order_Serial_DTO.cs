/*
 * Stores one serial against an order line as auto-properties on a DTOBase subclass with no logic;
 * invoiceno is nullable, so a serial may be kept with no invoice key.
 */
using System;

namespace Backend.API.v1.dto.Quote
{
#nullable enable
    public class Qu_Sales_Order_Serial_DTO : DTOBase
    {
        public long salesorderserialno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? salesorderdetailno { get; set; }
        public string? serial { get; set; }
        public Int64? invoiceno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
