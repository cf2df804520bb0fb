/*
 * Four request types on RequestBase; three add nothing beyond their type, and
 * NexusInitiatedTaskStatus adds task type and status strings.
 */
namespace ReplicationCore
{
    public class SyncRequest : RequestBase
    {
        public SyncRequest() { }
    }

    
    public class ApplyHistoryRequest: RequestBase
    {
        public ApplyHistoryRequest() { }
    }
    public class DataIntegrityCheckRequest : RequestBase
    {
        public DataIntegrityCheckRequest() { }
    }

	public class NexusInitiatedTaskStatus : RequestBase
	{
		public string TaskType { get; set; }

		public string Status { get; set; }

	}
}
