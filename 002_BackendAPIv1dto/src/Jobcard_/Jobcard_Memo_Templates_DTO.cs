/*
 * Carries one named template as auto-properties on a DTOBase subclass with no logic; name and memo
 * are nullable strings, and nothing here requires either or keeps name unique.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Jobcard_
{
#nullable enable
    public class Jobcard_Memo_Templates_DTO : DTOBase
    {
        public long jobcard_memo_templatesno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string? name { get; set; }
        public string? memo { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
