/*
 * Holds one serial string for a received line linked by the nullable grvdetailno, with an optional
 * expiry_date. Here grvno is a non-nullable int, so an unset value reads 0 instead of null.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Goods_Receiving_Serial_DTO : DTOBase
    {
        public long grvserialno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? grvdetailno { get; set; }
        public int grvno { get; set; }
        public string serial { get; set; }
        public DateTime? expiry_date { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
