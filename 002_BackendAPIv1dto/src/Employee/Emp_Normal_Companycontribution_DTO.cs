/*
 * Holds one standing company contribution line for an employee: a tax code, two account
 * references, a description and an amount.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Normal_Companycontribution_DTO : DTOBase
    {
        public long pkno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? employeeno { get; set; }
        public long? taxcodeno { get; set; }
        /// <summary>
        /// glaccno and payment_glaccno are separate nullable references, so either may be set
        /// without the other.
        /// </summary>
        public long? glaccno { get; set; }
        public long? payment_glaccno { get; set; }
        public string? description { get; set; }
        /// <summary>
        /// amount is a non-nullable decimal, so an unset line reads 0m.
        /// </summary>
        public decimal amount { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
