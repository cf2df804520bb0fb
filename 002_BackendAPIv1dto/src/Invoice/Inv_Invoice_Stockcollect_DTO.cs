/*
 * Records one stock collection for an invoice: nullable datum and empno, the nullable invoiceno
 * link, and a signature held as both a byte array and a string, each null until set.
 * Inv_Invoice_Stockcollect_Detail_DTO points back to it through collectionno.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Invoice_Stockcollect_DTO : DTOBase
    {
        public Int64 collectionno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<DateTime> datum { get; set; }
        public Nullable<Int64> invoiceno { get; set; }
        public byte[] signature_image { get; set; }
        public string signature_data { get; set; }
        public Nullable<Int64> empno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
