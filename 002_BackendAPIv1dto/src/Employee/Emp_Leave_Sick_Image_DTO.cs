/*
 * Links a sick leave entry to a document image through two nullable long references.
 */
using System;

namespace Backend.API.v1.dto.Employee
{
    public class Emp_Leave_Sick_Image_DTO : DTOBase
    {
        public long sickleaveimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// The leave reference is named sickleaveno here, while Emp_Leave_Sick_DTO keys its rows as
        /// sickno.
        /// </summary>
        public long? sickleaveno { get; set; }
        public long? docimgno { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string? c_hash { get; set; }
    }
}
