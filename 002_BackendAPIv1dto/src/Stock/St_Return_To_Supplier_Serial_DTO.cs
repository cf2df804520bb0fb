/*
 * Holds one serial string for a return line linked by the nullable rtsdetailno; unlike the
 * receiving serial DTO it has no header number or expiry date.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Return_To_Supplier_Serial_DTO : DTOBase
    {
        public long rtsserialno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? rtsdetailno { get; set; }
        public string serial { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
