/*
 * Carries one area row as settable auto-properties with no logic, inheriting DTOBase; the c_
 * values are nullable, so they can stay unset.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbarea_DTO : DTOBase
    {
        public long areano { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string description { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
