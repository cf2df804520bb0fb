/*
 * Carries one service feedback entry with optional customer, job card and employee numbers, a
 * memo, dates, status flags and five Int16 criteria values.
 */
using System;

namespace Backend.API.v1.dto.Customer
{
    public class Db_Service_Feedback_DTO : DTOBase
    {
        public Int64 servicefeedbackno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public Int64? customerno { get; set; }
        public Int64? jobcardno { get; set; }
        public Int64? employeeno { get; set; }
        public String memo { get; set; }
        /// <summary>
        /// datum is a non-nullable DateTime, so an unset value is DateTime.MinValue, while
        /// followupdate can be null.
        /// </summary>
        public DateTime datum { get; set; }
        public DateTime? followupdate { get; set; }
        public Boolean resolved { get; set; }
        public Boolean feedback_complete { get; set; }
        /// <summary>
        /// criteria1 to criteria5 are Int16 values that can hold -32768 to 32767, and nothing here
        /// limits them to a smaller scale.
        /// </summary>
        public Int16 criteria1 { get; set; }
        public Int16 criteria2 { get; set; }
        public Int16 criteria3 { get; set; }
        public Int16 criteria4 { get; set; }
        public Int16 criteria5 { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
