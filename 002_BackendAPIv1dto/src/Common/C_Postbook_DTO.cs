/*
 * Holds one post book record: int branch, delivery method, server and editing user codes, posting,
 * edit and expected arrival times, the recipient, a waybill number and a description in what.
 */
using System;
using System.Net.Http;
using System.Security.Claims;

namespace Backend.API.v1.dto.Common
{
    public class C_Postbook_DTO : DTOBase
    {
        public long postno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public int branchno { get; set; }
        public DateTime? dateposted { get; set; }
        /// <summary>
        /// Keep the spelling as it stands; a rename changes the public property name callers bind
        /// to.
        /// </summary>
        public int delverymethodno { get; set; }
        public DateTime? editdate { get; set; }
        public DateTime? expectedarrivaltime { get; set; }
        public string postto { get; set; }
        /// <summary>
        /// An int of its own, separate from server_idno and server_pk.
        /// </summary>
        public int serverno { get; set; }
        public int useredit { get; set; }
        public string waybillno { get; set; }
        public string what { get; set; }
        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
