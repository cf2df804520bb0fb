/*
 * Keyed by groupno, with a nullable parentno for pointing at another row and separate description
 * and display_text strings; nothing derives one string from the other or checks parentno against
 * groupno.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbgroups_DTO : DTOBase
    {
        public long groupno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public string description { get; set; }
        public long? parentno { get; set; }
        public string sarscode { get; set; }
        public string display_text { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
