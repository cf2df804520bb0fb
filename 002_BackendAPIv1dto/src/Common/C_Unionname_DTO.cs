/*
 * Holds one union entry: its name, contacts, telephone numbers and a note as text, plus bank
 * account number text and int bank, branch and bank type codes.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Unionname_DTO : DTOBase
    {
        public long unionno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// The account number is a string, so leading zeros survive; the bank codes are ints that
        /// default to 0.
        /// </summary>
        public string bankaccno { get; set; }
        public int bankbranchno { get; set; }
        public int bankno { get; set; }
        public int banktypeno { get; set; }
        public string contacts { get; set; }
        public string nota { get; set; }
        public string telnumbers { get; set; }
        public string unionname { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
