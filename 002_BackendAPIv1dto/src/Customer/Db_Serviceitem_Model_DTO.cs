/*
 * Carries a service item model with a description and a nullable makeno that can be left null.
 */
using System;

namespace Backend.API.v1.dto.Customer
{
    public class Db_Serviceitem_Model_DTO : DTOBase
    {
        public Int64 db_serviceitem_modelno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String description { get; set; }
        public Int64? makeno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
