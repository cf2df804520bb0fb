/*
 * Carries a grid report default keyed by formname, with nullable empno, secgroupno and reportno
 * values.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Gridreport_Default_DTO : DTOBase
    {
        public Int64 gridreportdefaultno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String formname { get; set; }
        /// <summary>
        /// empno, secgroupno and reportno can each be null independently, and nothing here requires
        /// any of them to be set.
        /// </summary>
        public Int64? empno { get; set; }
        public Int64? secgroupno { get; set; }
        public Int64? reportno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
