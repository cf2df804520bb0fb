/*
 * Holds one address record tied to a custno value, with street, building, erf, GPS and lookup
 * fields, as plain auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbmasteraddress_DTO : DTOBase
    {
        public long addressno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public System.Nullable<long> custno { get; set; }
        public string add1 { get; set; }
        public string add2 { get; set; }
        public string add3 { get; set; }
        public System.Nullable<long> addresstypeno { get; set; }
        public string boxno { get; set; }
        /// <summary>
        /// branchno and serverno are plain ints here, whereas Dbmaster_DTO holds branchno as a
        /// nullable long, so copying between them needs a null check and a narrowing cast.
        /// </summary>
        public int branchno { get; set; }
        public string building { get; set; }
        public string buildingnumber { get; set; }
        public System.Nullable<long> cityno { get; set; }
        public System.Nullable<long> countryno { get; set; }
        /// <summary>
        /// is_pobox is a bool that defaults to false, and nothing here checks it against boxno.
        /// </summary>
        public bool is_pobox { get; set; }
        public string erfno { get; set; }
        /// <summary>
        /// gpslat and gpslong are strings, so no numeric range or format is enforced here.
        /// </summary>
        public string gpslat { get; set; }
        public string gpslong { get; set; }
        public System.Nullable<long> provinceno { get; set; }
        public int serverno { get; set; }
        public System.Nullable<long> subburbno { get; set; }
        public string zipcode { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
