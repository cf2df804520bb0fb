/*
 * Holds one route description entry as plain auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbroute_DTO : DTOBase
    {
        /// <summary>
        /// The key here is named id rather than ending in no, so name-based mapping must use id
        /// exactly.
        /// </summary>
        public long id { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
