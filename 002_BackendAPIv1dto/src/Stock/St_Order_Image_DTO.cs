/*
 * Pairs an order with an image through nullable orderno and docimgno, matching the shape of the
 * other image DTOs, plus the shared server and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Order_Image_DTO : DTOBase
    {
        public long orderimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? orderno { get; set; }
        public long? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
