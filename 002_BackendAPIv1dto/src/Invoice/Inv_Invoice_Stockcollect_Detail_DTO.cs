/*
 * Records the decimal quantity collected for one invoice line within one stock collection, linking
 * collectionno and inv_invoice_detailno; both are nullable, so either side may be missing.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Invoice_Stockcollect_Detail_DTO : DTOBase
    {
        public Int64 collectiondetailno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> collectionno { get; set; }
        public Nullable<Int64> inv_invoice_detailno { get; set; }
        public decimal quantity_collected { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
