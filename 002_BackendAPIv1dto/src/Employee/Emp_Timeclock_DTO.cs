/*
 * Carries one clock entry for an employee with nullable clock_in and clock_out; the hours and
 * payamount values are stored decimals and are not computed from the timestamps here.
 */
using System;
using Backend.API.v1.dto;
using Backend.API.v1;
namespace Backend.API.v1.dto.Employee
{
    public class Emp_Timeclock_DTO : DTOBase
    {
        public long timeclockno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public long? employeeno { get; set; }
        public DateTime? clock_in { get; set; }
        public DateTime? clock_out { get; set; }
        /// <summary>
        /// A shift from 08:00 to 17:30 spans 9.5 hours, but hours_worked holds whatever a caller
        /// sets; the same applies to is_complete versus a non-null clock_out.
        /// </summary>
        public decimal hours_worked { get; set; }
        public decimal overtime_worked { get; set; }
        public decimal nighthours_worked { get; set; }
        public bool is_publicholiday { get; set; }
        public bool is_complete { get; set; }
        /// <summary>
        /// approved is a bool and approvedbyno a nullable long; nothing here requires approvedbyno
        /// to be set when approved is true.
        /// </summary>
        public bool approved { get; set; }
        public long? approvedbyno { get; set; }
        public string note { get; set; }
        public decimal payamount { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
