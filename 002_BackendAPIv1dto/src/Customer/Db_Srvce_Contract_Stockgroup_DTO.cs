/*
 * Carries a row joining a nullable service_contractno to a nullable stockgroupno, with a Decimal
 * peritem_included_amount.
 */
using System;

namespace Backend.API.v1.dto.Customer
{
    public class Db_Srvce_Contract_Stockgroup_DTO : DTOBase
    {
        public Int64 dbsrvcontractgrpno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public Int64? service_contractno { get; set; }
        public Int64? stockgroupno { get; set; }
        /// <summary>
        /// peritem_included_amount is non-nullable and defaults to 0 when not assigned.
        /// </summary>
        public Decimal peritem_included_amount { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
