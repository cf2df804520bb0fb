/*
 * Holds one discount-per-stock-group record as plain get/set properties on a DTOBase subclass,
 * with no validation or logic of its own.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Discount_Perstockgroup_DTO : DTOBase
    {
        public long stgroupdiscno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public decimal discount_perc { get; set; }
        /// <summary>
        /// stockgroupno and customerno are nullable, so null rather than 0 marks an unset
        /// reference.
        /// </summary>
        public System.Nullable<long> stockgroupno { get; set; }
        public System.Nullable<long> customerno { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
