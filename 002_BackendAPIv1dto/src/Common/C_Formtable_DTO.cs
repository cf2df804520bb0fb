/*
 * Carries a form record with its formname, grouip, help_topic and note text.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Formtable_DTO : DTOBase
    {
        public Int64 formno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String formname { get; set; }
        /// <summary>
        /// Every text member here is a plain string with no length or content checks.
        /// </summary>
        public String grouip { get; set; }
        public String help_topic { get; set; }
        public String note { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
