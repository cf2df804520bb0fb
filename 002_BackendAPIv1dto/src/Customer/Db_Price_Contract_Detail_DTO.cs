/*
 * Holds one price contract line that prices a stock item per unit, as plain auto-properties on a
 * DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Db_Price_Contract_Detail_DTO : DTOBase
    {
        public long dbpricecontractdetailno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public System.Nullable<long> pricecontractno { get; set; }
        public System.Nullable<long> unitno { get; set; }
        public System.Nullable<long> stockno { get; set; }
        /// <summary>
        /// unitprice_exc and unitprice_inc are stored independently, and no code here derives one
        /// from the other using vatno or discount_perc, so callers must keep them in step.
        /// </summary>
        public decimal unitprice_exc { get; set; }
        public System.Nullable<long> vatno { get; set; }
        public decimal unitprice_inc { get; set; }
        public decimal discount_perc { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
