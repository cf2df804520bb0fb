/*
 * Carries a record whose only payload is a nullable docimgno, the same name as the document image
 * DTO's number, plus the shared server and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Common
{
    public class C_Document_Image_Unassociated_DTO : DTOBase
    {
        public Int64 unassociatedimg { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }

        public Int64? docimgno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public Int64? c_version { get; set; }
        public String c_hash { get; set; }
    }
}
