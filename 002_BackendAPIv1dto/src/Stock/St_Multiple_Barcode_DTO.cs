/*
 * Links one barcode string to nullable stockno, unitno and lotno references with a decimal
 * quantity; nothing here checks the barcode for duplicates or limits quantity, so zero or negative
 * values pass through.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Multiple_Barcode_DTO : DTOBase
    {
        public long stmbno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string barcode { get; set; }
        public long? stockno { get; set; }
        public long? unitno { get; set; }
        public decimal quantity { get; set; }
        public long? lotno { get; set; }
        public string note { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
