/*
 * Carries one contact record as get/set auto-properties with no validation or behavior, inheriting
 * DTOBase. References such as custno, titleno and typeno are nullable longs, so null can mean no
 * link, while the bool flags default to false when never assigned.
 */
using System;
namespace Backend.API.v1.dto.Customer
{
    public class Dbcontactdetail_DTO : DTOBase
    {
        public long contactno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }

        public bool accounts { get; set; }
        public bool allowcalls { get; set; }
        public bool allowemail { get; set; }
        public string cellno { get; set; }
        public long? custno { get; set; }
        public int designation { get; set; }
        public string emailaddress { get; set; }
        public long? jobfunctionno { get; set; }
        public string name { get; set; }
        public string nota { get; set; }
        /// <summary>
        /// photo and signature are raw byte arrays that stay null when not set; nothing here limits
        /// their size or format.
        /// </summary>
        public byte[] photo { get; set; }
        public byte[] signature { get; set; }
        public long? titleno { get; set; }
        public long? typeno { get; set; }
        public long? jobdescriptionno { get; set; }
        public string skype_id { get; set; }
        public bool receive_quote { get; set; }

        public DateTime? c_modified { get; set; }
        public DateTime? c_created { get; set; }
        public long? c_version { get; set; }
        public string c_hash { get; set; }
    }
}
