/*
 * Carries a computer client record with its computername, unique_identifier and login state.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Computerclients_DTO : DTOBase
    {
        public Int64 machineno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String computername { get; set; }
        public String unique_identifier { get; set; }
        /// <summary>
        /// is_loggedin and loggon_time are separate properties, so setting one does not update the
        /// other, and is_loggedin starts false.
        /// </summary>
        public Boolean is_loggedin { get; set; }
        public DateTime? loggon_time { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
