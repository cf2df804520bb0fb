/*
 * Holds one payment-terms entry as plain auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbpaymentterms_DTO : DTOBase
    {
        public long paymenttermsno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public string description { get; set; }
        public decimal earlypayment_discount_perc { get; set; }
        public string name { get; set; }
        /// <summary>
        /// paidwithindays is a decimal while terms is an int, both default to 0, and neither of
        /// them nor earlypayment_discount_perc is range-checked.
        /// </summary>
        public decimal paidwithindays { get; set; }
        public int terms { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
