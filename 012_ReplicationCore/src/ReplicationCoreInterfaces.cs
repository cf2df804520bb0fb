/*
 * Declares the asynchronous contract for a replication node and two enums; change sets and repair
 * sets move as files, produced by a Get method and consumed by a matching method that takes fn.
 */
using System.Collections.Generic;
using System.Threading.Tasks;

namespace ReplicationCore
{
	public interface IReplicationNode
	{
		string NodeName { get; }

		Task<TopLevelDataHashes> GetTopLevelDataHashes(bool RecalcHashes);
		Task<RowLevelDataHashes> GetRowLevelDataHashes(string tblname, bool RecalcHashes);
		Task<ReplicationRequest> GetReplicationRequest(int requesting_serverno);
		Task<ReplicationRequest> GetRepairReplicationRequest(Dictionary<string, List<string>> tofix);
		Task<GetChangeSetAsFileResult> GetChangeSetAsFile(ReplicationRequest request);
		Task<bool> ImportChangeSetFromFile(string fn);
		Task<bool> ReapplyChanges(Dictionary<string, List<string>> tofix);
		Task<bool> ReapplyChangesAll();
		Task<int> GetServerNo();

		Task<RepairSetFileResult> GetRepairSetFile(RepairSetRequest rreq);
		Task<bool> RepairFromRepairSetFile(string fn);
	}

	/// <summary>
	/// Unknown is pinned to 0, so a default-initialised value reads as Unknown, not Acquire.
	/// </summary>
	public enum ObjectLockOperation
	{
		Unknown = 0,
		Acquire = 1,
		Release = 2,
	}

	/// <summary>
	/// With no explicit values, Normal is 0 and therefore the default, and Rebuild is 1.
	/// </summary>
	public enum ReplicationRequestTypes
	{
		Normal,
		Rebuild
	}
}
