/*
 * Holds one scheduled appointment: start and end times, subject, description, location, an all-day
 * flag, status, label and event type codes, recurrence and reminder info as strings, and optional
 * customer, job card and sales order links.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Sched_Appointment_DTO : DTOBase
    {
        public long appointmentno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Both times are nullable, and nothing here checks that endtime falls after starttime.
        /// </summary>
        public DateTime? starttime { get; set; }
        public DateTime? endtime { get; set; }
        public string subject { get; set; }
        public int status { get; set; }
        public string description { get; set; }
        public int label { get; set; }
        public string location { get; set; }
        public bool allday { get; set; }
        public int eventtype { get; set; }
        public string recurrenceinfo { get; set; }
        public string reminderinfo { get; set; }
        public long? customerno { get; set; }
        public long? jobcardno { get; set; }
        public long? salesorderno { get; set; }
        /// <summary>
        /// A string id kept alongside the numeric keys.
        /// </summary>
        public string outlook_id { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
