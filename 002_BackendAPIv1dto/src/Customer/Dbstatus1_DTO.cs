/*
 * Holds one status description entry as plain auto-properties on a DTOBase subclass, and
 * Dbstatus2_DTO has the same members but is a separate type.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbstatus1_DTO : DTOBase
    {
        /// <summary>
        /// statusno is a non-nullable long, so it reads 0 until a caller sets it.
        /// </summary>
        public long statusno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
