/*
 * Adds one table name to the fields of DataIntegrityRequest.
 */
namespace ReplicationCore
{
	public class DataIntegrityRowLevelRequest :DataIntegrityRequest
    {
		public string TableName { get; set; }

	}
}
