/*
 * Ties one serial number string to an invoice line through the nullable inv_invoice_detailno,
 * which is named differently from invoicedetailno in Inv_Invoice_Detaillot_DTO.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Invoice_Detail_Serial_DTO : DTOBase
    {
        public Int64 invoicedetailserialno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> inv_invoice_detailno { get; set; }
        public string serialno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
