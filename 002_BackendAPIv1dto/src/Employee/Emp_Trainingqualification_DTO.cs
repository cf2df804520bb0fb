/*
 * Carries one qualification row with description, trainingref and nota strings, branchno, serverno
 * and useredit ints, and a nullable editdate; it matches Emp_Trainingcourse_DTO except that
 * trainingref replaces coursecode.
 */
using System;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Trainingqualification_DTO : DTOBase
    {
        public long qualificationno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public int branchno { get; set; }
        public string description { get; set; }
        public DateTime? editdate { get; set; }
        public string nota { get; set; }
        public int serverno { get; set; }
        public string trainingref { get; set; }
        public int useredit { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
