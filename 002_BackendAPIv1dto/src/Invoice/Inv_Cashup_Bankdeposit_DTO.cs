/*
 * Stores one deposit record as auto-properties on a DTOBase subclass, with no logic; each note_
 * field and coins is a separate decimal, and nothing here sums them into a total.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Invoice
{
#nullable enable
    public class Inv_Cashup_Bankdeposit_DTO : DTOBase
    {
        public long bankdepositno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string? bank_name { get; set; }
        /// <summary>
        /// datum is non-nullable, so a deposit built without it reads as DateTime.MinValue rather
        /// than null.
        /// </summary>
        public DateTime datum { get; set; }
        public string? bank_accountno { get; set; }
        public decimal note_10 { get; set; }
        public decimal note_20 { get; set; }
        public decimal note_50 { get; set; }
        public decimal note_100 { get; set; }
        public decimal note_200 { get; set; }
        public decimal coins { get; set; }
        public Int64? employeeno { get; set; }
        public bool completed { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
