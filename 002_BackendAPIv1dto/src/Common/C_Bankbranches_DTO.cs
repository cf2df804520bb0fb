/*
 * Carries one bank branch record, with a nullable bankno, as plain settable properties.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Bankbranches_DTO : DTOBase
    {
        public Int64 bankbranchno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public Int64? bankno { get; set; }
        /// <summary>
        /// Codes, contacts, the swift code and telephone numbers are all raw strings, so no format
        /// is checked here.
        /// </summary>
        public String branchcode { get; set; }
        public String branchname { get; set; }
        public String contacts { get; set; }
        public String swiftcode { get; set; }
        public String telnumbers { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
