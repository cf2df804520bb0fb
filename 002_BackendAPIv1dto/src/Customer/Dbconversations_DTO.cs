/*
 * Carries one conversation record as settable auto-properties with no logic, inheriting DTOBase.
 * References to other rows are nullable longs, and conversationdate and followupdate are nullable
 * DateTime values.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbconversations_DTO : DTOBase
    {
        public long conversationsno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public long? aboutno { get; set; }
        public bool completed { get; set; }
        public bool is_followup { get; set; }
        public DateTime? conversationdate { get; set; }
        public long? custno { get; set; }
        public long? empno { get; set; }
        public DateTime? followupdate { get; set; }
        public string nota { get; set; }
        public long? typeno { get; set; }
        public string withwhom { get; set; }
        public long? pipeline_stageno { get; set; }
        /// <summary>
        /// time_begin and time_end are non-nullable TimeSpan values that default to TimeSpan.Zero,
        /// and nothing here ties duration_minutes to their difference: 09:00 to 10:30 gives 90 only
        /// if the caller sets it.
        /// </summary>
        public TimeSpan time_begin { get; set; }
        public TimeSpan time_end { get; set; }
        public int duration_minutes { get; set; }
        public long? contactno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
