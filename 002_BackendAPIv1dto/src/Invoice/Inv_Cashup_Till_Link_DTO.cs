/*
 * Pairs a nullable cashuptillno with a nullable tillno in one settable DTOBase record keyed by
 * linkno; either side may be left null.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Cashup_Till_Link_DTO : DTOBase
    {
        public Int64 linkno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> cashuptillno { get; set; }
        public Nullable<Int64> tillno { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
