/*
 * Holds one custom report layout: a name, a report identifier string and the layout data as a byte
 * array in bits.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Report_Custom_Layout_DTO : DTOBase
    {
        public long customrptlayoutno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string name { get; set; }
        public string report { get; set; }
        /// <summary>
        /// An array reference, so a new instance holds null rather than an empty array.
        /// </summary>
        public byte[] bits { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
