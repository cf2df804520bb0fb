/*
 * Carries a holiday entry with a country number, description, optional date and nota.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Holiday_DTO : DTOBase
    {
        public Int64 holidayno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        /// <summary>
        /// countryno here is a non-nullable Int32, unlike the Int64 countryno on the country DTO,
        /// and reads 0 when unset.
        /// </summary>
        public Int32 countryno { get; set; }
        public String description { get; set; }
        public DateTime? holidaydate { get; set; }
        public String nota { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
