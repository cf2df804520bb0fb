/*
 * Holds one payment run: a period, a pay date, two nullable references, a processed flag and nota.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Payment_Run_DTO : DTOBase
    {
        public long paymentrunno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// fromdate, todate and paydate are each nullable, and nothing here orders them.
        /// </summary>
        public DateTime? fromdate { get; set; }
        public DateTime? todate { get; set; }
        public DateTime? paydate { get; set; }
        /// <summary>
        /// ajno and payglaccno are long?, so a run can exist before either is assigned.
        /// </summary>
        public long? ajno { get; set; }
        public long? payglaccno { get; set; }
        /// <summary>
        /// processed is a non-nullable bool, so a new instance reads false until set.
        /// </summary>
        public bool processed { get; set; }
        public string? nota { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
