/*
 * Carries a business form record with a description, a nota text and a points value.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Businessform_DTO : DTOBase
    {
        public Int64 businessformno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String description { get; set; }
        public String nota { get; set; }
        /// <summary>
        /// points is a non-nullable Int32, so an unset value is 0.
        /// </summary>
        public Int32 points { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
