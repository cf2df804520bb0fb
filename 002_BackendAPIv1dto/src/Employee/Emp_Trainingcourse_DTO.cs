/*
 * Carries one course row with coursecode and description strings plus branchno, serverno and
 * useredit ints that default to 0; editdate is a nullable DateTime, separate from the c_modified
 * tracking value.
 */
using System;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Trainingcourse_DTO : DTOBase
    {
        public long courseno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public int branchno { get; set; }
        public string coursecode { get; set; }
        public string description { get; set; }
        public DateTime? editdate { get; set; }
        public string nota { get; set; }
        public int serverno { get; set; }
        public int useredit { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
