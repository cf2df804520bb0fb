/*
 * Holds one record as plain auto-properties on a DTOBase subclass, with no behaviour of its own;
 * nullable members may stay null while value-type members default to zero.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Invoice
{
#nullable enable
    public class Inv_3Rdparty_Finance_DTO : DTOBase
    {
        public long id { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? finance_customerno { get; set; }
        /// <summary>
        /// Unset percentages read as 0, not null.
        /// </summary>
        public decimal deposit_perc { get; set; }
        public decimal fee_perc { get; set; }
        public string? name { get; set; }
        public Int64? fee_glaccno { get; set; }
        public Int64? fee_taxno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
