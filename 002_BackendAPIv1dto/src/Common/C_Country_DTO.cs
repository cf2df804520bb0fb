/*
 * Carries a country record with its name, ISO and UN codes, phone code and a nullable currencyno.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Country_DTO : DTOBase
    {
        public Int64 countryno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String countryname { get; set; }
        /// <summary>
        /// isocode2 and isocode3 are plain strings, and nothing here enforces a two- or
        /// three-character length.
        /// </summary>
        public String isocode2 { get; set; }
        public String isocode3 { get; set; }
        public String phonecode { get; set; }
        public String uncode { get; set; }
        public Int64? currencyno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
