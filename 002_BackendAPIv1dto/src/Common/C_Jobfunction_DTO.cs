/*
 * Holds one job function name with its long key, the server_idno and server_pk pair, and nullable
 * c_ fields.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Jobfunction_DTO : DTOBase
    {
        public long jobfunctionno { get; set; }
        /// <summary>
        /// An int, not nullable, so a new instance holds 0 here until set.
        /// </summary>
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string jobfunction { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
