/*
 * Holds one satisfaction entry, with a description, a nota and a decimal point value, as plain
 * auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbsatisfaction_DTO : DTOBase
    {
        public long satisfactionno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public int compno { get; set; }
        /// <summary>
        /// compno and custno are non-nullable ints, so an unset value reads 0, and a long custno
        /// from another class needs an explicit cast to fit.
        /// </summary>
        public int custno { get; set; }
        public string description { get; set; }
        public string nota { get; set; }
        public decimal point { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
