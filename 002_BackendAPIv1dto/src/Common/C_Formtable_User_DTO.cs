/*
 * Carries a link record pairing a nullable formno with a nullable userno, each of which may be
 * null, plus its own form_user_no and the shared fields.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Formtable_User_DTO : DTOBase
    {
        public Int64 form_user_no { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public Int64? formno { get; set; }
        public Int64? userno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
