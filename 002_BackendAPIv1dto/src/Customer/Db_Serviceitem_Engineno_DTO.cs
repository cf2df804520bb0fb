/*
 * Holds one engine-number description entry as plain auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Serviceitem_Engineno_DTO : DTOBase
    {
        /// <summary>
        /// This key ends in id, not no, so name-based mapping must use it exactly as spelled.
        /// </summary>
        public long db_serviceitem_enginenoid { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
