/*
 * Joins one appointment to one resource through two nullable long keys, with its own appresno key,
 * the server pair and nullable c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Sched_Aptmnt_Resource_DTO : DTOBase
    {
        public long appresno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// The same long type as appointmentno in C_Sched_Appointment_DTO.
        /// </summary>
        public long? appointmentno { get; set; }
        public long? resourceno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
