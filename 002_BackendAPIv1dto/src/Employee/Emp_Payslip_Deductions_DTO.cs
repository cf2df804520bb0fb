/*
 * Carries one amount line keyed by pkno and tied to a payslip by a nullable payslipno; its
 * properties match Emp_Payslip_Earnings_DTO one for one, so only the type tells the two apart.
 */
using System;
using Backend.API.v1.dto;
using Backend.API.v1;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Payslip_Deductions_DTO : DTOBase
    {
        public long pkno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public long? payslipno { get; set; }
        public long? taxcodeno { get; set; }
        public long? glaccno { get; set; }
        public string description { get; set; }
        /// <summary>
        /// amount is a plain decimal, and no sign rule is applied here.
        /// </summary>
        public decimal amount { get; set; }
        public string tag { get; set; }
        public string nota { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
