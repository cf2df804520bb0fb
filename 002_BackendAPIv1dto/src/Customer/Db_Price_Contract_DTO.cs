/*
 * Holds one named price contract header as plain auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Price_Contract_DTO : DTOBase
    {
        public long pricecontractno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string name { get; set; }
        /// <summary>
        /// This is a plain bool, so it reads as false unless a caller sets it.
        /// </summary>
        public bool brisavex_export { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
