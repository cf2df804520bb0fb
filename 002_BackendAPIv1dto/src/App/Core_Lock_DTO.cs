/*
 * Holds one named lock record with an employee number and code, a lock time, and a computer number
 * and name, each nullable or free text.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Lock_DTO : DTOBase
    {
        public long core_lockno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string lockname { get; set; }
        public long? empno { get; set; }
        public string empcode { get; set; }
        /// <summary>
        /// Nullable, so a new instance has no lock time until one is set.
        /// </summary>
        public DateTime? datum_locked { get; set; }
        public long? computerno { get; set; }
        public string computername { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
