/*
 * Holds one tax system: a description, short and long names, an inclusive flag, a fixed flag and
 * an optional countryno link.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Tax_System_DTO : DTOBase
    {
        public long taxsystemno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public string name_short { get; set; }
        public string name_long { get; set; }
        public bool inclusive { get; set; }
        public long? countryno { get; set; }
        /// <summary>
        /// The @ prefix lets the C# keyword fixed serve as the property name; the name itself is
        /// fixed.
        /// </summary>
        public bool @fixed { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
