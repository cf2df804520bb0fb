/*
 * Holds one VAT entry: description, identification, note and code text, a rate and rate_per, fixed
 * and is_levy flags, an ouaccessno code and an optional taxsystemno link.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Vattable_DTO : DTOBase
    {
        public long vatno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public bool @fixed { get; set; }
        public string identification { get; set; }
        public string nota { get; set; }
        public int ouaccessno { get; set; }
        /// <summary>
        /// Both are decimal; nothing here relates rate to rate_per or bounds either.
        /// </summary>
        public decimal rate { get; set; }
        public decimal rate_per { get; set; }
        public string vatkode { get; set; }
        public long? taxsystemno { get; set; }
        public bool is_levy { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
