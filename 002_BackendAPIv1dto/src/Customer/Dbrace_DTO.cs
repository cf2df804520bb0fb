/*
 * Holds one racedescription entry as plain auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbrace_DTO : DTOBase
    {
        /// <summary>
        /// raceno is a non-nullable long, so an unset instance carries 0 rather than null.
        /// </summary>
        public long raceno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string racedescription { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
