/*
 * Holds one record that pairs a custno value with a docimgno value, both nullable longs, as plain
 * auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Image_DTO : DTOBase
    {
        /// <summary>
        /// dbimageno is a non-nullable long, so a new instance carries 0 until a caller sets it.
        /// </summary>
        public long dbimageno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public System.Nullable<long> custno { get; set; }
        public System.Nullable<long> docimgno { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
