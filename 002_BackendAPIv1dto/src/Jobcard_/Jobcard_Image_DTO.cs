/*
 * Keeps one link row of two nullable keys, jobcardno and docimgno, as auto-properties on a DTOBase
 * subclass with no logic; either key may be null.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Jobcard_
{
#nullable enable
    public class Jobcard_Image_DTO : DTOBase
    {
        public long jobcardimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public Int64? jobcardno { get; set; }
        public Int64? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
