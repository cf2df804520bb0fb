/*
 * Holds one record that pairs a serviceitemno value with a docimgno value, as plain
 * auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Serviceitem_Image_DTO : DTOBase
    {
        public long serviceitemimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        /// <summary>
        /// Both links are nullable longs, so null rather than 0 marks an unset link.
        /// </summary>
        public System.Nullable<long> serviceitemno { get; set; }
        public System.Nullable<long> docimgno { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
