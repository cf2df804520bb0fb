/*
 * Holds one reminder for an optional appointment: an alert time, customer SMS and email flags with
 * their targets, employee popup, SMS and email flags, and dismissed and sent-status flags.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Sched_Reminder_DTO : DTOBase
    {
        public long reminderno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? appointmentno { get; set; }
        public DateTime? alert_time { get; set; }
        /// <summary>
        /// Each channel flag is its own bool and each target string stays null until set, so a true
        /// flag can have no target.
        /// </summary>
        public bool customer_sms { get; set; }
        public string customer_sms_target { get; set; }
        public bool customer_email { get; set; }
        public string customer_email_target { get; set; }
        public bool employee_popup { get; set; }
        public bool employee_sms { get; set; }
        public bool employee_email { get; set; }
        public bool is_dismissed { get; set; }
        /// <summary>
        /// These sent-status flags start false on a new instance.
        /// </summary>
        public bool is_reminder_email_sent { get; set; }
        public bool is_reminder_sms_sent { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
