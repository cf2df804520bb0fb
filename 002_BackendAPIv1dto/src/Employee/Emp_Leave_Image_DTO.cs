/*
 * Links a leave entry to a document image through two nullable long references, leaveno and
 * docimgno.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Leave_Image_DTO : DTOBase
    {
        public long leaveimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// leaveno is nullable, so an image row may exist without a linked leave entry.
        /// </summary>
        public long? leaveno { get; set; }
        public long? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
