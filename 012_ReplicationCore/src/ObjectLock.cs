/*
 * Data holders for a node's change notice naming a database and server, and for named object
 * locks. A lock info records operation, lock name, requester, feedback, database and request time;
 * a result pairs it with a success flag.
 */
using MessagePack;
using System;

namespace ReplicationCore
{
    public class NodeDataChangeMessage
    {
        public string DatabaseID { get; set; }

        public string ServerUID { get; set; }

        public NodeDataChangeMessage() { }

		public NodeDataChangeMessage(string DatabaseID, string ServerUID)
        {
            this.DatabaseID = DatabaseID;
            this.ServerUID = ServerUID;
        }
	}

    public class ObjectLockInfo
    {
        public ObjectLockOperation operation;

        public String LockName;

        public String RequesterDescription;

        public String RequesterID;

        public String Feedback;

        public DateTimeOffset RequestedDT;

        public string DatabaseID;

        /// <summary>
        /// Stamps the request time at creation with DateTimeOffset.Now, the local clock with its
        /// offset; UpdateRequestedDT restamps it the same way.
        /// </summary>
        public ObjectLockInfo()
        {
            RequestedDT = DateTimeOffset.Now;
        }

        public void UpdateRequestedDT()
        {
            RequestedDT = DateTimeOffset.Now;
        }
    }

    public class ObjectLockResult
    {
        public bool Success;
        public ObjectLockInfo LockInfo;
    }
}
