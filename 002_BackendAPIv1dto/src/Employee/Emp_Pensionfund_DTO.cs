/*
 * Carries one fund row with the fund name in the pensionfund string and employee_perc and
 * employer_perc as decimals. No scale is fixed here, so 7.5 and 0.075 are both accepted, and
 * callers have to agree on which form applies.
 */
using System;
using Backend.API.v1.dto;
using Backend.API.v1;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Pensionfund_DTO : DTOBase
    {
        public long pensionfundno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string contacts { get; set; }
        public decimal employee_perc { get; set; }
        public decimal employer_perc { get; set; }
        public string nota { get; set; }
        public string pensionfund { get; set; }
        public string telnumbers { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
