/*
 * Adds a server UID to the fields inherited from ReplicationRequest.
 */
namespace ReplicationCore
{
    public class MasterStateRequest : ReplicationRequest
    {
        public string ServerUID { get; set; }
    }
}
