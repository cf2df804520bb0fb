/*
 * Holds one employer record as plain auto-properties on a DTOBase subclass, and nothing here
 * checks the format of the telno or email strings.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Employer_DTO : DTOBase
    {
        public long dbemployerno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string name { get; set; }
        public string telno { get; set; }
        public string email { get; set; }
        public System.Nullable<System.DateTime> employee_paydate { get; set; }
        /// <summary>
        /// employee_paydate is nullable but employee_payday is a plain int, so an unset payday
        /// reads as 0 rather than null.
        /// </summary>
        public int employee_payday { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
