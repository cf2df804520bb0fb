/*
 * Holds one service-item condition entry, a description with a free-text nota, as plain
 * auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Serviceitem_Condition_DTO : DTOBase
    {
        /// <summary>
        /// The key is a non-nullable long, so an unset instance carries 0.
        /// </summary>
        public long db_serviceitem_conditionno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public string nota { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
