/*
 * Base fields shared by requests: a server UID and a database ID.
 */
namespace ReplicationCore
{
    public class RequestBase
    {
        public string ServerUID { get; set; }
        public string DatabaseID { get; set; }

    }
}
