/*
 * Records one amount on a gift voucher, linked by the nullable giftvoucherno and by the nullable
 * invoiceno and creditnoteno; both, one or neither document number may be set, since this class
 * checks none of them.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Gift_Voucher_Transaction_DTO : DTOBase
    {
        public Int64 giftvouchertransno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> invoiceno { get; set; }
        public Nullable<Int64> creditnoteno { get; set; }
        public decimal amount { get; set; }
        public Nullable<Int64> giftvoucherno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
