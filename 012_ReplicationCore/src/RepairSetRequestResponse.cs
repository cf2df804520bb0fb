/*
 * Adds a request ID to ResponseBase's success flag and error message.
 */
namespace ReplicationCore
{
    public class RepairSetRequestResponse : ResponseBase
    {
        public string RequestID { get; set; }
    }
}
