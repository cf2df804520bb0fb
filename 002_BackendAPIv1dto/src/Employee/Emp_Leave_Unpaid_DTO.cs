/*
 * Holds one unpaid leave entry with a date range, the amount taken and edit details, as plain
 * properties.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Leave_Unpaid_DTO : DTOBase
    {
        public long unpaidleaveno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// The employee is named employeeno here rather than empno.
        /// </summary>
        public long? employeeno { get; set; }
        public DateTime? leavefrom { get; set; }
        public DateTime? leaveto { get; set; }
        /// <summary>
        /// leavetaken is a decimal that reads 0m when unset.
        /// </summary>
        public decimal leavetaken { get; set; }
        public string? nota { get; set; }
        /// <summary>
        /// This record names its edit fields edit_date and edit_userno, not editdate and usereditno
        /// as its siblings do.
        /// </summary>
        public DateTime? edit_date { get; set; }
        public long? edit_userno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
