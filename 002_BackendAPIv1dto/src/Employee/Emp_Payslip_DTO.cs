/*
 * Carries one payslip header with netpay as a decimal and fromdate/todate as nullable DateTime
 * values; nothing here checks that fromdate comes before todate or that netpay matches any line
 * amounts.
 */
using System;
using Backend.API.v1.dto;
using Backend.API.v1;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Payslip_DTO : DTOBase
    {
        public long payslipno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public long? employeeno { get; set; }
        public long? paymentrunno { get; set; }
        public decimal netpay { get; set; }
        public DateTime? fromdate { get; set; }
        public DateTime? todate { get; set; }
        public string nota { get; set; }
        /// <summary>
        /// custom_str1-3 and custom_int1-4 are generic slots with no meaning fixed here; the int
        /// slots default to 0 when unset, while the strings stay null.
        /// </summary>
        public string custom_str1 { get; set; }
        public string custom_str2 { get; set; }
        public string custom_str3 { get; set; }
        public int custom_int1 { get; set; }
        public int custom_int2 { get; set; }
        public int custom_int3 { get; set; }
        public int custom_int4 { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
