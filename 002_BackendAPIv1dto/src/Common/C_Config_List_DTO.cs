/*
 * Carries a configuration list entry keyed by a string id, with tag, name and a string payload
 * whose content format this class does not define.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Config_List_DTO : DTOBase
    {
        public String id { get; set; }
        public String tag { get; set; }
        public String name { get; set; }
        public String payload { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
