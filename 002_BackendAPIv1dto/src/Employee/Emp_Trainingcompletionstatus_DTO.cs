/*
 * Carries one status row keyed by statusno with a completionstatus string, editdate, nota and
 * useredit; useredit is an int, not the long used for keys elsewhere.
 */
using System;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Trainingcompletionstatus_DTO : DTOBase
    {
        public long statusno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string completionstatus { get; set; }
        public DateTime? editdate { get; set; }
        public string nota { get; set; }
        public int useredit { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
