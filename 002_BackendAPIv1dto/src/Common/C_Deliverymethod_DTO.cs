/*
 * Carries a delivery method record with a name and a nota text, adding nothing to DTOBase beyond
 * these and the shared c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Deliverymethod_DTO : DTOBase
    {
        public Int64 deliverymethodno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public String name { get; set; }
        public String nota { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
