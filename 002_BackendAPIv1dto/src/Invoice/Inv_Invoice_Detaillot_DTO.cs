/*
 * Records a lot quantity against one invoice line, linked by the nullable invoicedetailno;
 * lot_reference text and the nullable lotno are held side by side, and the decimal quantity
 * defaults to 0 when unset.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Invoice_Detaillot_DTO : DTOBase
    {
        public Int64 invdetaillotno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> invoicedetailno { get; set; }
        public string lot_reference { get; set; }
        public Nullable<Int64> lotno { get; set; }
        public decimal quantity { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
