/*
 * parentno is a nullable long like groupdifno, so a row can point at another row, and null can
 * mark a row with none; nothing here rejects cycles.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbgroupdifferentiation_DTO : DTOBase
    {
        public long groupdifno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string description { get; set; }
        public long? parentno { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
