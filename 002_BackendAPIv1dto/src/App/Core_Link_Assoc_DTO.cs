/*
 * Holds one association row that pairs local and remote identifiers, with sent and received times,
 * a sent payload hash, and optional links to local stock, sales order, invoice, credit note and
 * payment records.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.App
{
    public class Core_Link_Assoc_DTO : DTOBase
    {
        public long assocno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public long? entitytypeno { get; set; }
        public long? local_id { get; set; }
        public string local_ref { get; set; }
        /// <summary>
        /// remote_id and remote_ref are strings, unlike the nullable long local_id, so remote keys
        /// are kept as text exactly as given.
        /// </summary>
        public string remote_id { get; set; }
        public string remote_ref { get; set; }
        public DateTime? received_datetime { get; set; }
        public DateTime? sent_datetime { get; set; }
        public string sent_payload_hash { get; set; }
        public long? local_stockno { get; set; }
        public long? local_salesorderno { get; set; }
        public long? local_invoiceno { get; set; }
        public long? local_creditnote { get; set; }
        public long? local_dbpaymentno { get; set; }
        /// <summary>
        /// The c_ fields are all nullable and nothing here sets or checks them, so a new instance
        /// holds null in each.
        /// </summary>
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
