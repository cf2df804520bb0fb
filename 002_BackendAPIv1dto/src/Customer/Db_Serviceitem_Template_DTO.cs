/*
 * Carries a service item template with a templatename and text fields for make, model, regno,
 * engineno, serieno and vinno.
 */
using System;

namespace Backend.API.v1.dto.Customer
{
    public class Db_Serviceitem_Template_DTO : DTOBase
    {
        public Int64 db_serviceitem_templateno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String templatename { get; set; }
        public String make { get; set; }
        public String model { get; set; }
        public String regno { get; set; }
        public String engineno { get; set; }
        public String serieno { get; set; }
        public String vinno { get; set; }
        /// <summary>
        /// weight is a non-nullable Decimal that defaults to 0, while servicemonth is a string, so
        /// no month range is checked here.
        /// </summary>
        public Decimal weight { get; set; }
        public String servicemonth { get; set; }
        public String description { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
