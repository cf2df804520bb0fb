/*
 * Carries a business type name with its btpoints value as settable properties.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Businesstypes_DTO : DTOBase
    {
        public Int64 businesstypeno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        /// <summary>
        /// btpoints is Decimal and can hold fractional values, unlike the Int32 points on the
        /// business form DTO.
        /// </summary>
        public Decimal btpoints { get; set; }
        public String businesstype { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
