/*
 * Names a server and a database, with a RecalcHashes flag, and inherits ResponseBase's success and
 * error fields.
 */
namespace ReplicationCore
{
    public class DataIntegrityRequest : ResponseBase
    {
        public string ServerUID { get; set; }
        public string DatabaseID { get; set; }
        public bool RecalcHashes { get; set; }

    }
}
