/*
 * Carries one code row with description, explanation, a sarsincomecodeno string and a
 * taxpercentage decimal; because sarsincomecodeno is text, leading zeros are kept.
 */
using System;
using Backend.API.v1.dto;
using Backend.API.v1;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Taxincomecodes_DTO : DTOBase
    {
        public long taxincomecodeno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string description { get; set; }
        public string explanation { get; set; }
        public string sarsincomecodeno { get; set; }
        /// <summary>
        /// taxpercentage is not range checked, so values above 100 are accepted.
        /// </summary>
        public decimal taxpercentage { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
