/*
 * Ties one serial number string to a credit note line through the nullable creditnotedetailno, one
 * serial per record keyed by creditnotedetailserialno, plus the c_ fields every DTO here carries.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Creditnote_Detail_Serial_DTO : DTOBase
    {
        public Int64 creditnotedetailserialno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> creditnotedetailno { get; set; }
        public string serialno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
