/*
 * Carries one configuration pair, ckey and cvalue, plus a nullable glaccno. Unlike most sibling
 * DTOs, it has no numeric record number and no server_idno/server_pk pair.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Config_DTO : DTOBase
    {
        public String ckey { get; set; }

        public String cvalue { get; set; }
        public Int64? glaccno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
