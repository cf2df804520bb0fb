/*
 * Links two rows through nullable debit_detailno and credit_detailno, with allocation_debit and
 * allocation_credit decimals and a reason string; it has no logic.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbdetaillinkedallocation_DTO : DTOBase
    {
        public long allocationno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public long? debit_detailno { get; set; }
        public long? credit_detailno { get; set; }
        public long? custno { get; set; }
        public string reason { get; set; }
        /// <summary>
        /// Both amounts default to 0m, and nothing here checks that they match or stay within
        /// either linked row's own debit or credit.
        /// </summary>
        public decimal allocation_debit { get; set; }
        public decimal allocation_credit { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
