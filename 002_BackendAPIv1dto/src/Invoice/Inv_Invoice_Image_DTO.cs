/*
 * Links an invoice to a document image by two nullable Int64 numbers, invoiceno and docimgno, in
 * one settable record keyed by invoiceimageno; either may be null.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Invoice_Image_DTO : DTOBase
    {
        public Int64 invoiceimageno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> invoiceno { get; set; }
        public Nullable<Int64> docimgno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
