/*
 * Links an unpaid leave entry to a document image through two nullable long references.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Leave_Unpaid_Image_DTO : DTOBase
    {
        public long unpaidleaveimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// unpaidleaveno and docimgno are both long?, so either reference may be null.
        /// </summary>
        public long? unpaidleaveno { get; set; }
        public long? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
