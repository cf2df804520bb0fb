/*
 * Holds one event subscriber row: a long sub_id with a target table name and a tag.
 */
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Event_Subscriber_DTO : DTOBase
    {
        public long sub_id { get; set; }
        public string target_table { get; set; }
        public string tag { get; set; }
    }
}
