/*
 * Keeps one lookup row, a key with a nullable description, as auto-properties on a DTOBase
 * subclass with no logic or validation.
 */
using Backend.API.v1.dto;
using System;

namespace Backend.API.v1.dto.Jobcard_
{
#nullable enable
    public class Jobcard_Task_Type_DTO : DTOBase
    {
        public long jobcard_task_typeno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string? description { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public string? c_hash { get; set; }
    }
#nullable disable
}
