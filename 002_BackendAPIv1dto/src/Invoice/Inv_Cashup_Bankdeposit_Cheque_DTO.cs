/*
 * Carries one cheque row as plain auto-properties on a DTOBase subclass, with no logic; Int64? and
 * string? members allow null, and the rest default to zero.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Invoice
{
#nullable enable
    public class Inv_Cashup_Bankdeposit_Cheque_DTO : DTOBase
    {
        public long bankdepositchequeno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? bankdepositno { get; set; }
        public Int64? custno { get; set; }
        public string? chequeno { get; set; }
        public string? customer_name { get; set; }
        public Int64? bankbranchno { get; set; }
        public string? bankbranchcode { get; set; }
        /// <summary>
        /// cheque_amount is a non-nullable decimal, so an unset amount is 0 and cannot be told
        /// apart from a real zero.
        /// </summary>
        public decimal cheque_amount { get; set; }
        public string? nota { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
