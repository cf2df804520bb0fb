/*
 * Holds one event log entry: a non-nullable log_id plus nullable links, an update time and an
 * action string.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Event_Log_DTO : DTOBase
    {
        public long log_id { get; set; }
        public long? sub_idno { get; set; }
        public long? pk { get; set; }
        public DateTime? work_update { get; set; }
        public string table_action { get; set; }
    }
}
