/*
 * Carries a service item property definition: a name and a proptype string whose permitted values
 * this class does not restrict.
 */
using System;

namespace Backend.API.v1.dto.Customer
{
    public class Db_Serviceitem_Property_DTO : DTOBase
    {
        public Int64 db_serviceitem_propertyno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String name { get; set; }
        public String proptype { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
