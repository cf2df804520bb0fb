/*
 * Holds one serial number record with many nullable references (creditnoteno, grvno, invoiceno,
 * jobcardno, rtsno, stadjno, salesorderno and others) that can be filled in any combination, since
 * the class enforces no rule on which are set. is_lost is a plain bool defaulting to false, and
 * serialno is free text with no uniqueness check here.
 */
using System;

namespace Backend.API.v1.dto.Stock
{
    public class St_Serial_Number_DTO : DTOBase
    {
        public long serialnumno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? creditnoteno { get; set; }
        public long? grvno { get; set; }
        public long? invoiceno { get; set; }
        public long? jobcardno { get; set; }
        public long? rtsno { get; set; }
        public string serialno { get; set; }
        public long? stockno { get; set; }
        public string memo { get; set; }
        public long? bom_prod_runno { get; set; }
        public long? bomno { get; set; }
        public long? stadjno { get; set; }
        public long? salesorderno { get; set; }
        public DateTime? expiry_date { get; set; }
        public long? wh_transfer_orderno { get; set; }
        public long? warehouseno { get; set; }
        public long? takeno { get; set; }
        public bool is_lost { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
