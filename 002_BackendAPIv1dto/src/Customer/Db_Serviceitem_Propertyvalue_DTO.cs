/*
 * Carries one property value, joining a nullable propertyno and serviceitemno. The value itself is
 * held as the string propvalue whatever proptype says.
 */
using System;

namespace Backend.API.v1.dto.Customer
{
    public class Db_Serviceitem_Propertyvalue_DTO : DTOBase
    {
        public Int64 db_serviceitem_propertyvalueno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public Int64? propertyno { get; set; }
        public Int64? serviceitemno { get; set; }
        public String propvalue { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
