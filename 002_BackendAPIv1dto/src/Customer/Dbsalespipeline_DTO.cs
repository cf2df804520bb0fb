/*
 * Holds one sales pipeline stage entry, with its ordering, display text and won and lost flags, as
 * plain auto-properties on a DTOBase subclass.
 */
namespace Backend.API.v1.dto.Customer
{
    public class Dbsalespipeline_DTO : DTOBase
    {
        public long pipelineno { get; set; }
        public int server_idno { get; set; }
        public long server_pk { get; set; }
        public int ordering { get; set; }
        public string description { get; set; }
        /// <summary>
        /// parentno is a nullable long, and nothing here checks it against any pipelineno or stops
        /// is_won and is_lost from both being true.
        /// </summary>
        public System.Nullable<long> parentno { get; set; }
        public string display_text { get; set; }
        public bool is_won { get; set; }
        public bool is_lost { get; set; }
        public System.Nullable<System.DateTime> c_modified { get; set; }
        public System.Nullable<System.DateTime> c_created { get; set; }
        public System.Nullable<long> c_version { get; set; }
        public string c_hash { get; set; }
    }
}
