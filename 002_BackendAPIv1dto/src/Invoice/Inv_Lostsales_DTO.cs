/*
 * Records a lost sale as settable DTOBase properties: description and nota as text, quantity and
 * estvalue as decimals, and nullable employeeno and datum. It has no invoice, customer or branch
 * number.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Lostsales_DTO : DTOBase
    {
        public Int64 lostsalesno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public string description { get; set; }
        public decimal quantity { get; set; }
        public Nullable<Int64> employeeno { get; set; }
        public decimal estvalue { get; set; }
        public Nullable<DateTime> datum { get; set; }
        public string nota { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
