/*
 * Carries one row keyed by pay_frequencyno with frequency and nota strings; frequency is free
 * text, so no interval or count is derived from it here.
 */
using System;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Pay_Frequency_DTO : DTOBase
    {
        public long pay_frequencyno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string frequency { get; set; }
        public string nota { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
