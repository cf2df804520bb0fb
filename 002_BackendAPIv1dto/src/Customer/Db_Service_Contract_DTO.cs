/*
 * Carries a service contract with a name and a description; beyond these it holds only the shared
 * server and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Customer
{
    public class Db_Service_Contract_DTO : DTOBase
    {
        public Int64 service_contractno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String name { get; set; }
        public String description { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
