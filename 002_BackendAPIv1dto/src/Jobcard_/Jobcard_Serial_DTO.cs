/*
 * Holds one serial entry as auto-properties on a DTOBase subclass with no logic; serial may be
 * null, and nothing here checks its format or its uniqueness against other rows.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Jobcard_
{
#nullable enable
    public class Jobcard_Serial_DTO : DTOBase
    {
        public long jobserialno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? jobcardetailno { get; set; }
        public Int64? jobcardno { get; set; }
        public string? serial { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
