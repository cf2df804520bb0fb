/*
 * Keeps one contra entry as auto-properties on a DTOBase subclass, with no logic; amount and
 * vat_amount are independent decimals, and neither is derived from the other.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Invoice
{
#nullable enable
    public class Inv_Cashup_Contra_DTO : DTOBase
    {
        public long cashup_contra_no { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? accountno { get; set; }
        public decimal amount { get; set; }
        public Int64? cashup_no { get; set; }
        public string? description { get; set; }
        /// <summary>
        /// vatno is nullable while vat_amount is not, so a row with no vatno still reads vat_amount
        /// as 0 by default.
        /// </summary>
        public Int64? vatno { get; set; }
        public decimal vat_amount { get; set; }
        public string? reference { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
