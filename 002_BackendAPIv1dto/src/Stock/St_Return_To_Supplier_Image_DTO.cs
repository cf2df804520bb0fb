/*
 * Pairs a return record with an image through nullable rtsno and docimgno, in the same shape as
 * the other image DTOs, with no logic of its own.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Return_To_Supplier_Image_DTO : DTOBase
    {
        public long rtsimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? rtsno { get; set; }
        public long? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
