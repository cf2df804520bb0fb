/*
 * Records a lot quantity against one credit note line, linked by the nullable creditnotedetailno;
 * both lot_reference text and a nullable lotno are held, and quantity is a decimal, so fractional
 * amounts fit.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Creditnote_Detail_Lot_DTO : DTOBase
    {
        public Int64 creditnotedetaillotno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> creditnotedetailno { get; set; }
        public string lot_reference { get; set; }
        public Nullable<Int64> lotno { get; set; }
        public decimal quantity { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
