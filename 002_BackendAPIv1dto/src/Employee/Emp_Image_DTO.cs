/*
 * Links an employee to a document image through two nullable long references. It adds nothing
 * beyond these and the common server and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Image_DTO : DTOBase
    {
        public long empimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// employeeno and docimgno are both long?, so either side of the link may be null.
        /// </summary>
        public long? employeeno { get; set; }
        public long? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
