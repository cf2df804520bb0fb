using System;
using Backend.API.v1.dto;
using Backend.API.v1;
namespace Backend.API.v1.dto.Employee
{
    /// <summary>
    /// Carries one row naming a taxmethod string with a percentage decimal and a nota; percentage
    /// has no range or scale check, so both 25 and 0.25 can be stored.
    /// </summary>
    public class Emp_Taxmethod_DTO : DTOBase
    {
        public long taxmethodno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string nota { get; set; }
        public decimal percentage { get; set; }
        public string taxmethod { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
