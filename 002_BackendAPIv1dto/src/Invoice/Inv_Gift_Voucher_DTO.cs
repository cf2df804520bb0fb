/*
 * Holds a gift voucher: its voucherno text, a decimal balance, a promotional flag and a nullable
 * expiry_date, where null leaves the date unset instead of using DateTime.MinValue.
 */
using System;

namespace Backend.API.v1.dto.Invoice
{
    public class Inv_Gift_Voucher_DTO : DTOBase
    {
        public Int64 giftvoucherno { get; set; }
        public Int32 server_idno { get; set; }
        public Int64 server_pk { get; set; }
        public string voucherno { get; set; }
        public decimal balance { get; set; }
        public bool is_promotional { get; set; }
        public Nullable<DateTime> expiry_date { get; set; }
        public Nullable<DateTime> c_modified { get; set; }
        public Nullable<DateTime> c_created { get; set; }
        public Nullable<Int64> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
