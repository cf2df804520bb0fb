/*
 * Carries settings tied to a form through a nullable formno, with a note, a schedule and a checked
 * state.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Formtable_Setting_DTO : DTOBase
    {
        public Int64? formno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String note { get; set; }
        public String schedule { get; set; }
        /// <summary>
        /// The @ prefix lets the C# keyword checked serve as the property name checked; checked_dt
        /// is a separate property and is not set when it changes.
        /// </summary>
        public Boolean @checked { get; set; }
        public DateTime? checked_dt { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
