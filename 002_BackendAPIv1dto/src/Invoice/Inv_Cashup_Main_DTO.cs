/*
 * Carries one cashup record as auto-properties on a DTOBase subclass, with no logic; auditno and
 * auditno_end are separate nullable fields, and no relation between them is enforced here.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Invoice
{
#nullable enable
    public class Inv_Cashup_Main_DTO : DTOBase
    {
        public long cashupno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? auditno { get; set; }
        public DateTime? datum { get; set; }
        /// <summary>
        /// total and float_increase are plain decimals that default to 0; neither is computed from
        /// any other member here.
        /// </summary>
        public decimal total { get; set; }
        public decimal float_increase { get; set; }
        public DateTime? asof { get; set; }
        public Int64? tillno { get; set; }
        public Int64? branchno { get; set; }
        public Int64? auditno_end { get; set; }
        public Int64? edit_userno { get; set; }
        public DateTime? edit_datetime { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
