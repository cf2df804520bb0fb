/*
 * Carries one counted amount for a till cashup as settable DTOBase properties; cashuptillno is
 * nullable, so a count can be held with no cashup link, and an unset amount reads as 0.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Cashup_Till_Count_DTO : DTOBase
    {
        public Int64 countno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public Nullable<Int64> cashuptillno { get; set; }
        public string type { get; set; }
        public decimal amount { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
